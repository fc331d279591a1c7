' Connects the screens to the practitioner-card and billing layers. It loads a card situation into
' shared globals, reads and writes practitioner, replacement and prescriber rows through DAO
' recordsets on bdd, and builds filtered queries over stored care sheets and sent batches. Most
' routines work through module-level state shared with other modules, such as situec,
' identtableprat, situcps, the recordset rs and the index lists. The list builders refill a
' parallel identifier list that later calls read by position, so a list must be fetched before an
' index taken from it is passed back. Card reads go through FISISV_LireCartePS and a status-code
' switch, while practitioner settings are split between the praticien table and INI files.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module Interface_entree_cps

    ''' <summary>
    ''' Activates situation wsituec of the inserted card. It refuses a situation disabled in the
    ''' INI, a specialty-99 situation refused by cpsremplacantouCS, any non-99 situation in
    ''' centre-of-health mode, and a specialty that fails verifspecialitevalide. Otherwise it sets
    ''' situec and reloads the per-practitioner globals. fse_valide is forced True on entry and is
    ''' set False only by the replacement and centre-of-health refusals, so the INI and specialty
    ''' refusals return False with fse_valide still True.
    ''' </summary>
    Public Function chargerSituationCps(wsituec As Short, ByRef fse_valide As Boolean, ByRef nouveau_praticien As Boolean) As Boolean

        ' Attention !  la interface_entree_situation doit être coordonnée avec cette fonction

        fse_valide = True

        ' The INI key is field 8 of the situation row followed by "desactivee", the same suffix
        ' that maj_praticien_complete writes. The default of 0 means a missing key leaves the
        ' situation enabled, and only the value 1 blocks it.
        If GetPrivateProfileInt("general", situcps(wsituec).Fields(8) & "desactivee", 0, structures_publiques_librairie.tcecini) = 1 Then

            majcsv.rep = MsgBox("Cette situation est désactivée sur ce poste" & vbCrLf & "Utilisez une autre situation d'exercice")
            chargerSituationCps = False
            Exit Function
        End If

        ' remplacant situation 99 autorisé   ##
        If CStr(situcps(wsituec).Fields(13)) = "99" Then

            ' A negative result clears the selection by setting identtableprat and situec to 0,
            ' calls enleve_cps and reports the sheet as invalid before returning.
            If cpsremplacantouCS(wsituec) < 0 Then
                MsgBox("Cette situation ne peut être utilisée actuellement")
                identtableprat = 0
                situec = 0
                enleve_cps()
                fse_valide = False
                chargerSituationCps = False
                Exit Function
            End If
        ElseIf modecentredesante Then
            identtableprat = 0
            MsgBox("Mode CENTRE de SANTE : TransCAM n'accepte que les cartes centre de santé dans ce mode")
            enleve_cps()
            fse_valide = False
            chargerSituationCps = False
            Exit Function
        End If

        ' A refused specialty returns before situec is assigned, so the previously selected
        ' situation stays current.
        If Not verifspecialitevalide(Val(situcps(wsituec).Fields(13))) Then Return False
        situec = wsituec
        ' cpspresente is set to -1 before the reload. It is dropped to 0 only around enregcps and
        ' set back to -1 right after that call.
        cpspresente = -1
        Dim i As Short
        ' Lets pending window messages run a hundred times before the globals are reloaded.
        For i = 1 To 100
            System.Windows.Forms.Application.DoEvents()
        Next i
        ' Every loader below reads from situcps(situec) or the card blocks, so this sequence must
        ' stay after the assignment of situec.
        nomcps = bloc1cps.Fields(5)
        typps = dettypps(situcps(situec).Fields(13))
        chargementprestanuitferie()
        detlibspe()
        interface_librairie.chdonfds()
        cpspresente = 0
        ' nouveau_praticien is passed by reference straight to enregcps, so the caller gets
        ' whatever value that call leaves in it.
        accesbd32.enregcps(situec, nouveau_praticien)
        cpspresente = -1
        ' These reloads run after enregcps, in this order, and complete the switch to the new
        ' situation.
        chargementcaissepraticien()
        ChargementOptionsPraticien()
        chargermutuellesspecialite()
        initparfds()

        chargerSituationCps = True

    End Function

    ''' <summary>
    ''' Thin wrapper over donnps.controlecle. verificationIdentPrescripteur treats a negative result
    ''' as a key failure.
    ''' </summary>
    Public Function controlecle(ByRef idpr As Object) As Object


        Return donnps.controlecle(idpr)

    End Function

    ''' <summary>
    ''' Read-only accessors over donnpatient, used by callers that do not reference that module
    ''' directly.
    ''' </summary>
    Public Function ps_concerne_parcours() As Boolean

        Return donnpatient.psconcerneparcours

    End Function
    Public Function libelle_specialite() As String

        Return donnpatient.libspe

    End Function

    ''' <summary>
    ''' Checks the specialty of a situation on the second card, taken from situcps2 rather than
    ''' situcps. In replacement mode only specialty 99 is accepted: spe = 1 with pourRemplacant True
    ''' shows the message and returns False. Specialty 99 in replacement mode returns True without
    ''' calling verifspecialitevalide. Outside replacement mode the result comes from
    ''' verifspecialitevalide.
    ''' </summary>
    Public Function estSpecialiteSituation2Valide(indexSituation As Integer, pourRemplacant As Boolean) As Boolean

        ' Val of field 13 yields 0 for a non-numeric value, and 0 then fails the replacement test.
        Dim spe As Integer = Val(situcps2(indexSituation).Fields(13))

        If pourRemplacant And (spe <> 99) Then

            MsgBox("Spécialité " & spe & " vous devez être spécialité 99 pour le mode remplacant")
            Return False

        End If

        If Not pourRemplacant Then
            If Not verifspecialitevalide(spe) Then
                Return False
            End If
        End If


        Return True

    End Function
    ''' <summary>
    ''' Accepts a prescriber identifier only when both controlecle and DONNPS.controlepres return a
    ''' non-negative value. The key check runs first, so a bad key returns False without calling
    ''' controlepres.
    ''' </summary>
    Public Function verificationIdentPrescripteur(ByRef cleInvalide As Boolean, Optional identPrescripteur As String = "Nothing") As Boolean

        ' The literal text "Nothing" is the default, so omitting the argument checks the
        ' prescriber id of the current care sheet in facfse.
        If identPrescripteur = "Nothing" Then
            identPrescripteur = facfse.ident.idprescripteur
        End If

        Dim iv As Object
        iv = controlecle(identPrescripteur)

        ' iv is an Object, so this comparison with 0 is late-bound on whatever controlecle
        ' returned.
        If iv < 0 Then
            Return False
        End If
        If DONNPS.controlepres(identPrescripteur) < 0 Then
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns True as soon as any remplacant row carries this replacing identifier, whatever the
    ''' situations on either side.
    ''' </summary>
    Public Function remplacantDansBase(noIdentFactCle As String) As Boolean

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset("select * from remplacant where identremplacant='" & interface_entree_generale_librairie.PrepareForSQL(noIdentFactCle) & "'")

        ' A DAO recordset has EOF and BOF both true only when the query returned no rows.
        If Not (rs.EOF And rs.BOF) Then
            rs.Close()
            rs = Nothing
            Return True
        Else
            rs.Close()
            rs = Nothing
            Return False
        End If

    End Function

    ''' <summary>
    ''' Adds a replacement link between the given replacing card and situation and the current
    ''' practitioner's situation situec. It returns False without writing when a row with the same
    ''' four keys already exists. The idps column comes from listeIdentifiantsPraticiens, so
    ''' getListePraticiens must have filled that list with indexPraticien in range.
    ''' </summary>
    Public Function ajouterRemplacant(indexPraticien As Integer, identRemplace As String, identRemplacant As String, situationRemplacant As String) As Boolean

        ' situationRemplacant and situec go into the query unquoted, so they must be numeric text.
        ' For example situationRemplacant "2" with situec 1 gives "situationremplacant=2 and ...
        ' situationremplace=1".
        sqlstr = "select * from remplacant where identremplacant='" & interface_entree_generale_librairie.PrepareForSQL(Trim(identRemplacant)) & "' and situationremplacant=" & Trim(situationRemplacant) & " and identremplace='" & interface_entree_generale_librairie.PrepareForSQL(identRemplace) & "' and situationremplace=" & Trim(Str(situec)) & " order by identremplace"

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If rs.EOF And rs.BOF Then
            ' The new row stores the identifiers untrimmed even though the lookup above trimmed
            ' identRemplacant.
            rs.AddNew()
            rs.Fields.Item("identremplacant").Value = identRemplacant
            rs.Fields.Item("identremplace").Value = identRemplace
            rs.Fields.Item("situationremplacant").Value = situationRemplacant
            rs.Fields.Item("situationremplace").Value = situec
            rs.Fields.Item("idps").Value = Trim(listeIdentifiantsPraticiens(indexPraticien))
            rs.Update()
            Return True
        Else
            Return False
        End If

    End Function

    Public Sub supprimerRemplacant(selremp As String, identRemplace As String)

        ' selremp is parsed by position. Its first 11 or its first 12 characters may match
        ' identremplacant, and the replacing situation is the single character just before the
        ' last one. For a 14-character selremp that is character 13. Only the first matching row
        ' is deleted.
        Dim sql As String = "select * from remplacant where identremplace='" & interface_entree_generale_librairie.PrepareForSQL(identRemplace) & "' and situationremplace=" & Trim(Str(situec)) & " and (identremplacant='" & interface_entree_generale_librairie.PrepareForSQL(Mid(selremp, 1, 11)) & "' or identremplacant='" & interface_entree_generale_librairie.PrepareForSQL(Mid(selremp, 1, 12)) & "') and situationremplacant=" & Mid(selremp, Len(selremp) - 1, 1) & " order by identremplace"
        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Not (rs.EOF And rs.BOF) Then
            rs.Delete()
        End If

        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Looks up a practitioner by name, first name and billing number. Name and first name are
    ''' upper-cased before the comparison, while noIdentFact is used as given.
    ''' </summary>
    Public Function praticienDansBase(nomPs As String, prenomPs As String, noIdentFact As String) As Boolean

        sqlstr = "select * from praticien where nomps='" & interface_entree_generale_librairie.PrepareForSQL(UCase(nomPs)) & "' and prenomps='" & interface_entree_generale_librairie.PrepareForSQL(UCase(prenomPs)) & "' and noidentfac='" & interface_entree_generale_librairie.PrepareForSQL(noIdentFact) & "'"

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Not (rs.EOF And rs.BOF) Then Return True Else Return False

    End Function

    Public Sub supprimerPraticien(indexPraticien As Integer)

        ' The row is chosen through listeIdentifiantsPraticiens, so the index must come from the
        ' last getListePraticiens call.
        sqlstr = "delete from praticien where idps=" & Trim(listeIdentifiantsPraticiens(indexPraticien)) & ""
        bdd.Execute(sqlstr)

    End Sub

    ''' <summary>
    ''' Display record for a practitioner. specialite is filled only by getInfosPraticienCourant,
    ''' and the list builders leave it empty.
    ''' </summary>
    Public Structure infoPraticien
        Dim nomPs As String
        Dim prenomPs As String
        Dim identifiantPs As String
        Dim specialite As String
    End Structure
    ''' <summary>
    ''' Returns the practitioners and rebuilds listeIdentifiantsPraticiens in the same order, so
    ''' position k in the returned list and in that list describe the same row. identifiantPs joins
    ''' noidentfac and its key, so "12345678" and "9" give "123456789". A null first name becomes
    ''' empty through videsinull.
    ''' </summary>
    Public Function getListePraticiens() As List(Of infoPraticien)

        Dim liste As New List(Of infoPraticien)
        listeIdentifiantsPraticiens.Clear()

        sqlstr = "select * from praticien"

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (rs.EOF And rs.BOF) Then
            rs.MoveFirst()
            While Not rs.EOF
                listeIdentifiantsPraticiens.Add(rs.Fields("IdPS").Value)
                Dim infoP As New infoPraticien

                infoP.nomPs = rs.Fields("nomps").Value
                infoP.prenomPs = videsinull(rs.Fields("prenomps"))
                infoP.identifiantPs = rs.Fields("noidentfac").Value & rs.Fields("cleidentfac").Value

                liste.Add(infoP)
                rs.MoveNext()
            End While
        End If

        Return liste

    End Function

    ''' <summary>
    ''' Finds the position of a practitioner in the same unordered "select * from praticien" used by
    ''' getListePraticiens, so the positions line up when both queries return rows in the same
    ''' order. An empty field in info matches anything. With all three fields empty the first row,
    ''' position 0, is returned.
    ''' </summary>
    Public Function getIndexPraticien(info As infoPraticien) As Integer

        sqlstr = "select * from praticien"

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        Dim compteur As Integer = -1
        If Not (rs.EOF And rs.BOF) Then

            rs.MoveFirst()

            While Not rs.EOF

                ' The counter moves before the test, so it holds the 0-based position of the row
                ' being compared.
                compteur += 1

                If ((info.nomPs.Length = 0 Or info.nomPs = rs.Fields("nomps").Value) And
                    (info.prenomPs.Length = 0 Or info.prenomPs = rs.Fields("prenomps").Value) And
                    (info.identifiantPs.Length = 0 Or info.identifiantPs = rs.Fields("noidentfac").Value & rs.Fields("cleidentfac").Value)) Then

                    Return compteur

                End If

                rs.MoveNext()

            End While
        End If

        ' When nothing matches, the counter has reached the last row's position and that value is
        ' returned. An empty table gives -1.
        Return compteur

    End Function

    ''' <summary>
    ''' Reads the row of the current practitioner identtableprat. When no row exists, the result has
    ''' nomPs set to "" and the other fields left at their defaults, and callers can test nomPs for
    ''' that case.
    ''' </summary>
    Public Function getInfosPraticienCourant() As infoPraticien

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset("select * from praticien where idps = " & identtableprat)

        If rs.EOF Then
            rs.Close()
            rs = Nothing
            getInfosPraticienCourant.nomPs = ""
            Exit Function
        End If

        Dim infoP As New infoPraticien

        infoP.nomPs = rs.Fields("nomps").Value
        infoP.prenomPs = videsinull(rs.Fields("prenomps"))
        infoP.identifiantPs = rs.Fields("noidentfac").Value & rs.Fields("cleidentfac").Value
        infoP.specialite = rs.Fields("specialite").Value

        rs.Close()
        rs = Nothing

        Return infoP

    End Function


    ''' <summary>
    ''' Copies the module values optioncoordination, datepreminstall and dateinstallsm into wdynapp.
    ''' The caller must already have put the record in AddNew or Edit mode. A blank date is stored
    ''' as the OLE Automation zero date, and the module value is reset to it as well.
    ''' getOptionsPraticien turns that zero date back into an empty string, so blank values make the
    ''' round trip.
    ''' </summary>
    Public Sub maj_praticien_base(ByRef wdynapp As DAO.Recordset)

        wdynapp.Fields.Item("optioncoordination").Value = Trim(optioncoordination.Value)
        Dim si As String = videsichrz(datepreminstall.Value)
        If UCase(Trim(si)) = "" Then
            wdynapp.Fields.Item("datepreminstall").Value = System.DateTime.FromOADate(0)
            datepreminstall.Value = System.DateTime.FromOADate(0)
        Else
            ' CDate parses the text with the current culture, so the "dd/mm/yyyy" form produced by
            ' getOptionsPraticien reads back correctly under day-first settings.
            wdynapp.Fields.Item("datepreminstall").Value = CDate(datepreminstall.Value)
        End If
        si = videsichrz(dateinstallsm.Value)
        If UCase(Trim(si)) = "" Then
            wdynapp.Fields.Item("dateinstallsm").Value = System.DateTime.FromOADate(0)
            dateinstallsm.Value = System.DateTime.FromOADate(0)
        Else
            wdynapp.Fields.Item("dateinstallsm").Value = CDate(dateinstallsm.Value)
        End If
    End Sub

    ''' <summary>
    ''' Builds the full option set for the practitioner at indexPraticien by combining the praticien
    ''' row, the global overseas-tariff flags of tcecini and the practitioner's own section in
    ''' fisisv32.ini. An empty idPs in the result means that no row was found.
    ''' </summary>
    Public Function getOptionsPraticien(indexPraticien As Integer) As optionsPraticien

        Dim infos As New optionsPraticien

        sqlstr = "select * from praticien where idps=" & Trim(listeIdentifiantsPraticiens(indexPraticien)) & ""

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If (rs.EOF And rs.BOF) Then
            infos.idPs = ""
            Return infos
        End If

        rs.MoveFirst()

        infos.idPs = rs.Fields("IdPS").Value
        infos.nomPs = rs.Fields("nomps").Value
        infos.prenomPs = videsinull(rs.Fields("prenomps"))
        infos.codeCivilite = videsinull(rs.Fields("codecivilite"))
        infos.noIdentFact = videsinull(rs.Fields("noidentfac"))
        infos.cleIdentFact = videsinull(rs.Fields("cleidentfac"))
        infos.codeConventionnel = rs.Fields("codconventionnel").Value
        infos.specialite = rs.Fields("specialite").Value

        ' The database values are tested for truth and stored as plain Booleans, so any non-zero
        ' value reads as True.
        If rs.Fields("depcmu").Value Then
            infos.depassementCMU = True
        Else
            infos.depassementCMU = False
        End If
        If rs.Fields("referent").Value Then
            infos.referent = True
        Else
            infos.referent = False
        End If

        infos.zoneTarifaire = rs.Fields("zonetarifaire").Value
        infos.zoneIk = rs.Fields("zoneik").Value

        infos.agrement1 = videsinull(rs.Fields("agrement1"))
        infos.agrement2 = videsinull(rs.Fields("agrement2"))
        infos.agrement3 = videsinull(rs.Fields("agrement3"))

        ' Stored letters map to enum values N, O and C. Anything else, including an empty value,
        ' maps to Aucun.
        infos.optionCoordination = getTypeOptionCoord(videsinull(rs.Fields("optioncoordination")))

        ' A null date and the zero date written by maj_praticien_base both come back as an empty
        ' string.
        If IsDBNull(rs.Fields("datepreminstall").Value) Then
            infos.dateGeneralisteNouveau = ""
        Else
            If rs.Fields("datepreminstall").Value = System.DateTime.FromOADate(0) Then
                infos.dateGeneralisteNouveau = ""
            Else
                ' In this format "mm" after "dd" means month, giving for example
                ' "05/03/2020"-style text that maj_praticien_base can parse again with CDate.
                infos.dateGeneralisteNouveau = VB6.Format(rs.Fields("datepreminstall").Value, "dd/mm/yyyy")
            End If
        End If

        If IsDBNull(rs.Fields("dateinstallsm").Value) Then
            infos.dateZoneSousMedicalisee = ""
        Else
            If rs.Fields("dateinstallsm").Value = System.DateTime.FromOADate(0) Then
                infos.dateZoneSousMedicalisee = ""
            Else
                infos.dateZoneSousMedicalisee = VB6.Format(rs.Fields("dateinstallsm").Value, "dd/mm/yyyy")
            End If
        End If

        infos.motDePasse = videsinull(rs.Fields("Password"))

        ' The default is Metropole. The region flags count only when tarifOM is 1, and each later
        ' flag overrides the earlier one. With both tarifantilles and tarifmayotte set to 1, the
        ' result is Mayotte.
        infos.tarifsOutreMer = eTarifsOutreMer.Metropole

        If GetPrivateProfileInt("general", "tarifOM", 0, structures_publiques_librairie.tcecini) = 1 Then

            If GetPrivateProfileInt("general", "tarifantilles", 0, structures_publiques_librairie.tcecini) = 1 Then
                infos.tarifsOutreMer = eTarifsOutreMer.Antilles
            End If
            If GetPrivateProfileInt("general", "tarifguyanereunion", 0, structures_publiques_librairie.tcecini) = 1 Then
                infos.tarifsOutreMer = eTarifsOutreMer.Guyane_Reunion
            End If
            If GetPrivateProfileInt("general", "tarifmayotte", 0, structures_publiques_librairie.tcecini) = 1 Then
                infos.tarifsOutreMer = eTarifsOutreMer.Mayotte
            End If
        End If

        Dim v_lng As Integer
        ' GetPrivateProfileString fills the 255-character buffer and returns the number of
        ' characters copied, and Left keeps only that part. The section name is "0" followed by
        ' the billing number and key, so "12345678" and "9" give the section "0123456789".
        Dim tb As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(255)
        Dim sectionPraticien As String = "0" & infos.noIdentFact & infos.cleIdentFact
        v_lng = GetPrivateProfileString(sectionPraticien, "telephone", "", tb.Value, 255, "fisisv32.ini")
        infos.telephone = Left(tb.Value, v_lng)

        v_lng = GetPrivateProfileString(sectionPraticien, "mail", "", tb.Value, 255, "fisisv32.ini")
        infos.mail = Left(tb.Value, v_lng)

        rs.Close()
        rs = Nothing

        Return infos

    End Function

    ''' <summary>
    ''' Saves the practitioner form. Phone and mail go to fisisv32.ini first, before the database
    ''' row is touched, so they are written even when an existing practitioner's row is not found
    ''' and the method exits. pratinouveau selects AddNew on the whole table or Edit on the row for
    ''' indexPraticien. The global overseas-tariff flags and the per-practitioner disabled flag are
    ''' rewritten in tcecini afterwards.
    ''' </summary>
    Public Sub maj_praticien_complete(indexPraticien As Integer, options As optionsPraticien)

        Dim sectionPraticien As String = "0" & options.noIdentFact & options.cleIdentFact
        WritePrivateProfileString(sectionPraticien, "telephone", options.telephone, "fisisv32.ini")
        WritePrivateProfileString(sectionPraticien, "mail", options.mail, "fisisv32.ini")

        Dim wdynapp As DAO.Recordset
        If pratinouveau Then
            sqlstr = "select * from praticien"
            wdynapp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            wdynapp.AddNew()
        Else
            sqlstr = "select * from praticien where idps=" & Trim(listeIdentifiantsPraticiens(indexPraticien)) & ""
            wdynapp = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
            If (wdynapp.EOF And wdynapp.BOF) Then
                wdynapp.Close()
                wdynapp = Nothing
                Exit Sub
            End If
            wdynapp.MoveFirst()
            wdynapp.Edit()
        End If

        ' saisie du nom
        wdynapp.Fields.Item("nomps").Value = options.nomPs
        wdynapp.Fields.Item("prenomps").Value = options.prenomPs
        wdynapp.Fields.Item("codecivilite").Value = options.codeCivilite
        wdynapp.Fields.Item("noidentfac").Value = options.noIdentFact
        wdynapp.Fields.Item("cleidentfac").Value = options.cleIdentFact

        wdynapp.Fields.Item("codconventionnel").Value = options.codeConventionnel
        wdynapp.Fields.Item("specialite").Value = options.specialite

        wdynapp.Fields.Item("zonetarifaire").Value = options.zoneTarifaire
        wdynapp.Fields.Item("zoneik").Value = options.zoneIk

        wdynapp.Fields.Item("agrement1").Value = options.agrement1
        wdynapp.Fields.Item("agrement2").Value = options.agrement2
        wdynapp.Fields.Item("agrement3").Value = options.agrement3

        ' The module flags medecinavecdepassementpourCMU and Declarat.medecinreferent follow the
        ' saved values at once, so the current session sees the change without a reload.
        If options.depassementCMU Then
            wdynapp.Fields.Item("depcmu").Value = True
            medecinavecdepassementpourCMU = True
        Else
            wdynapp.Fields.Item("depcmu").Value = False
            medecinavecdepassementpourCMU = False
        End If

        If options.referent Then
            wdynapp.Fields.Item("referent").Value = True
            Declarat.medecinreferent = True
        Else
            wdynapp.Fields.Item("referent").Value = False
            Declarat.medecinreferent = False
        End If

        ' The password is written only when the edited name equals the name on the inserted card,
        ' bloc1cps field 5. Otherwise the stored password is left as it was.
        If options.nomPs = structures_publiques_cps.bloc1cps.Fields(5) Then wdynapp.Fields.Item("Password").Value = options.motDePasse
        If pratinouveau Then
            ' A new practitioner gets the national identifier built from billing number plus key,
            ' with the key repeated in cleidentnat and both type columns set to "0".
            wdynapp.Fields.Item("noidentnat").Value = wdynapp.Fields.Item("noidentfac").Value & wdynapp.Fields.Item("cleidentfac").Value
            wdynapp.Fields.Item("cleidentnat").Value = wdynapp.Fields.Item("cleidentfac").Value
            wdynapp.Fields.Item("typcarteps").Value = "0"
            wdynapp.Fields.Item("typidentnat").Value = "0"
        End If

        ' maj_praticien must run before maj_praticien_base, because the latter copies the module
        ' values that the former has just set.
        maj_praticien(options.optionCoordination, options.dateGeneralisteNouveau, options.dateZoneSousMedicalisee)

        maj_praticien_base(wdynapp)

        ' reinitparcours is called before Update, while the record is still being edited.
        interface_librairie.reinitparcours()
        wdynapp.Update()

        ' When the current record's noidentnat is still empty, a second Edit fills it from
        ' noidentfac and cleidentfac in the same way as for a new practitioner.
        If videsinull(wdynapp.Fields.Item("noidentnat")) = "" Then
            wdynapp.Edit()
            wdynapp.Fields.Item("noidentnat").Value = wdynapp.Fields.Item("noidentfac").Value & wdynapp.Fields.Item("cleidentfac").Value
            wdynapp.Fields.Item("cleidentnat").Value = wdynapp.Fields.Item("cleidentfac").Value
            wdynapp.Fields.Item("typcarteps").Value = "0"
            wdynapp.Update()
        End If

        ' All three region flags are reset to 0 first, so at most one of them is left at 1 after
        ' the Select below.
        WritePrivateProfileString("general", "tarifantilles", "0", tcecini)
        WritePrivateProfileString("general", "tarifguyanereunion", "0", tcecini)
        WritePrivateProfileString("general", "tarifmayotte", "0", tcecini)
        ' A value of 0 writes tarifOM as 0 and leaves the region flags cleared. Any other value
        ' writes tarifOM as 1 plus the flag of the matching region.
        If options.tarifsOutreMer = 0 Then
            WritePrivateProfileString("general", "tarifOM", "0", tcecini)
        Else
            WritePrivateProfileString("general", "tarifOM", "1", tcecini)
            Select Case options.tarifsOutreMer
                Case eTarifsOutreMer.Antilles
                    WritePrivateProfileString("general", "tarifantilles", "1", tcecini)
                Case eTarifsOutreMer.Guyane_Reunion
                    WritePrivateProfileString("general", "tarifguyanereunion", "1", tcecini)
                Case eTarifsOutreMer.Mayotte
                    WritePrivateProfileString("general", "tarifmayotte", "1", tcecini)
            End Select
        End If

        ' The key is noidentfac followed by "desactivee", the same form that chargerSituationCps
        ' reads. When the practitioner is not disabled, the key is rewritten only if it currently
        ' holds 1, so no key is created for a practitioner who was never disabled.
        If options.desactive Then

            WritePrivateProfileString("general", videsinull(wdynapp.Fields.Item("noidentfac")) & "desactivee", "1", tcecini)

        Else
            If (GetPrivateProfileInt("general", videsinull(wdynapp.Fields.Item("noidentfac")) & "desactivee", 0, tcecini) = 1) Then
                WritePrivateProfileString("general", videsinull(wdynapp.Fields.Item("noidentfac")) & "desactivee", "0", tcecini)
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the accounting-export settings of the practitioner at praticienSelection. A selection
    ''' of -1 or a missing row returns the defaults of a new optionsAg2035.
    ''' </summary>
    Public Function getOptionsAg2035Praticien(praticienSelection As Integer) As optionsAg2035

        Dim options As New optionsAg2035

        If praticienSelection > -1 Then

            sqlstr = "select * from praticien where idps=" & Trim(listeIdentifiantsPraticiens(praticienSelection)) & ""

            Dim rs As DAO.Recordset = _
                bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

            If (rs.EOF And rs.BOF) Then
                Return options
            End If

            rs.MoveFirst()

            options.cheminAg2035_Exe = videsinull(rs.Fields("cheag"))
            options.cheminLienBanques = videsinull(rs.Fields("chelien"))
            options.cheminRecettes = videsinull(rs.Fields("cherecettes"))
            options.cheminRetoursNoemie = videsinull(rs.Fields("chenoemie"))
            ' Account numbers are formatted with "####", which drops leading zeros, so a null or 0
            ' account becomes an empty string and 706 becomes "706".
            options.compteRecettes = VB6.Format(zerosinull(rs.Fields("cpterecettese")), "####")
            options.compteTpAmo = VB6.Format(zerosinull(rs.Fields("cptetiersamo")), "####")
            options.compteTpAmc = VB6.Format(zerosinull(rs.Fields("cptetiersmut")), "####")
            options.suffixeActes = videsinull(rs.Fields("prefixe"))
            options.optionExportActesCCAM = zerosinull(rs.Fields("agoptccam"))
            options.exportAutoRSP = truesiun(zerosinull(rs.Fields("traiterretours")))

        End If

        Return options

    End Function

    ''' <summary>
    ''' Writes the accounting-export settings back through majchampbdd, with text fields trimmed.
    ''' When a bank-link path is set, majlienag2035 is also called, before rs.Update. A selection of
    ''' -1 or a missing row changes nothing.
    ''' </summary>
    Public Sub setOptionsAg2035Praticien(praticienSelection As Integer, options As optionsAg2035)

        If praticienSelection > -1 Then

            sqlstr = "select * from praticien where idps=" & Trim(listeIdentifiantsPraticiens(praticienSelection)) & ""

            Dim rs As DAO.Recordset = _
                bdd.OpenRecordset(sqlstr)

            If Not (rs.EOF And rs.BOF) Then

                rs.Edit()

                ' The option is narrowed to Short before majchampbdd stores it.
                Dim i As Short = options.optionExportActesCCAM
                majchampbdd(rs, "agoptccam", i)
                majchampbdd(rs, "chelien", Trim(options.cheminLienBanques))
                majchampbdd(rs, "cheag", Trim(options.cheminAg2035_Exe))
                majchampbdd(rs, "cherecettes", Trim(options.cheminRecettes))
                majchampbdd(rs, "chenoemie", Trim(options.cheminRetoursNoemie))
                majchampbdd(rs, "cpterecettese", Trim(options.compteRecettes))
                majchampbdd(rs, "cptetiersamo", Trim(options.compteTpAmo))
                majchampbdd(rs, "cptetiersmut", Trim(options.compteTpAmc))
                majchampbdd(rs, "prefixe", Trim(options.suffixeActes))
                rs.Fields.Item("traiterretours").Value = options.exportAutoRSP

                If options.cheminLienBanques <> "" Then
                    Dim cheminAg2035 As String
                    ' A folder path ending in a backslash gets the file name appended, so
                    ' "C:\Compta\" becomes "C:\Compta\ag2035.ag". Any other value is passed as a
                    ' full file path.
                    If Microsoft.VisualBasic.Right(options.cheminRecettes, 1) = "\" Then
                        cheminAg2035 = options.cheminRecettes & "ag2035.ag"
                    Else
                        cheminAg2035 = options.cheminRecettes
                    End If
                    mag2035.majlienag2035(options.cheminLienBanques, "TRANSCAM", cheminAg2035)
                End If
                rs.Update()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Stores the two configuration file paths, trimmed, on the practitioner row. A selection of -1
    ''' or a missing row leaves the database unchanged.
    ''' </summary>
    Public Sub setCheminsFichiersConfigurationPraticien(praticienSelection As Integer, fichierIni As String, fichierLien As String)

        If praticienSelection > -1 Then

            sqlstr = "select * from praticien where idps=" & Trim(listeIdentifiantsPraticiens(praticienSelection)) & ""

            Dim rs As DAO.Recordset = _
                bdd.OpenRecordset(sqlstr)

            If Not (rs.EOF And rs.BOF) Then
                rs.Edit()
                majchampbdd(rs, "chefini", Trim(fichierIni))
                majchampbdd(rs, "cheflien", Trim(fichierLien))
                rs.Update()
            End If

        End If

    End Sub

    ''' <summary>
    ''' Reads the two configuration file paths. The ByRef arguments keep their incoming values when
    ''' no row matches, and null columns come back as empty strings.
    ''' </summary>
    Public Sub getCheminsFichiersConfigurationPraticien(praticienSelection As Integer, ByRef fichierIni As String, ByRef fichierLien As String)


        sqlstr = "select * from praticien where idps=" & Trim(listeIdentifiantsPraticiens(praticienSelection)) & ""

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Not (rs.EOF And rs.BOF) Then
            rs.MoveFirst()

            fichierIni = videsinull(rs.Fields("chefini"))
            fichierLien = videsinull(rs.Fields("cheflien"))
        End If

    End Sub

    ''' <summary>
    ''' Inverse of getStrOptionCoord. Both map unknown input to the "no option" value, so a round
    ''' trip through the two functions keeps N, O and C unchanged.
    ''' </summary>
    Private Function getTypeOptionCoord(strOption As String) As etypeOptionCoordination
        Select Case strOption
            Case "N"
                Return etypeOptionCoordination.Aucun
            Case "O"
                Return etypeOptionCoordination.Optam
            Case "C"
                Return etypeOptionCoordination.OptamCo
            Case Else
                Return etypeOptionCoordination.Aucun
        End Select
    End Function

    Private Function getStrOptionCoord(typeOptionCoordination As etypeOptionCoordination) As String
        Select Case typeOptionCoordination
            Case etypeOptionCoordination.Aucun
                Return "N"
            Case etypeOptionCoordination.Optam
                Return "O"
            Case etypeOptionCoordination.OptamCo
                Return "C"
            Case Else
                Return "N"
        End Select
    End Function

    ''' <summary>
    ''' Sets only the module-level values. They reach the database when maj_praticien_base is called
    ''' on an open record.
    ''' </summary>
    Public Sub maj_praticien(typeOptionCoordination As etypeOptionCoordination, dateGeneralisteNouveau As String, dateZoneSousMedicalisee As String)

        optioncoordination.Value = getStrOptionCoord(typeOptionCoordination)
        datepreminstall.Value = dateGeneralisteNouveau
        dateinstallsm.Value = dateZoneSousMedicalisee

    End Sub

    ''' <summary>
    ''' Reads the coding and STS preferences of the current practitioner identtableprat through the
    ''' shared recordset rs. The index argument is not part of the query. Each null Boolean column
    ''' defaults to True and each null numeric column to 0. A missing row returns a default
    ''' structure.
    ''' </summary>
    Public Function getOptionsPraticienStr(indexPraticien As Integer) As optionsPraticienStr

        rs = bdd.OpenRecordset("select * from praticien where idps =" & identtableprat)

        If rs.EOF Then
            Return New optionsPraticienStr()
        Else
            Dim options As New optionsPraticienStr

            If IsDBNull(rs.Fields("gestionCCAM").Value) Then
                options.gestionCCAM = True
            Else
                options.gestionCCAM = rs.Fields("gestionCCAM").Value
            End If
            If IsDBNull(rs.Fields("gestionNGAP").Value) Then
                options.gestionNGAP = True
            Else
                options.gestionNGAP = rs.Fields("gestionNGAP").Value
            End If
            If IsDBNull(rs.Fields("utilisationSTS").Value) Then
                options.utilisationSTS = True
            Else
                options.utilisationSTS = rs.Fields("utilisationSTS").Value
            End If
            If IsDBNull(rs.Fields("stsassistanceauto").Value) Then
                options.stsassistanceauto = True
            Else
                options.stsassistanceauto = rs.Fields("stsassistanceauto").Value
            End If
            If IsDBNull(rs.Fields("stsaffichageinformation").Value) Then
                options.stsaffichageinformation = True
            Else
                options.stsaffichageinformation = rs.Fields("stsaffichageinformation").Value
            End If
            If IsDBNull(rs.Fields("gestionexecutant").Value) Then
                options.gestionexecutant = True
            Else
                options.gestionexecutant = rs.Fields("gestionexecutant").Value
            End If
            options.caisseexecutant = videsinull(rs.Fields("caisseexecutant"))

            options.detailoptionRechCCAM = zerosinull(rs.Fields("detailoptionRechCCAM"))
            options.detailcadrerechccam = zerosinull(rs.Fields("detailcadrerechccam"))
            options.defautcodeactivite = zerosinull(rs.Fields("defautcodeactivite"))
            options.defautcodephase = zerosinull(rs.Fields("defautcodephase"))


            Return options

        End If

    End Function

    ''' <summary>
    ''' Saves the coding and STS preferences on the current practitioner's row, then mirrors
    ''' gestionCCAM, gestionNGAP and gestionExecutant into the globals and reloads the
    ''' practitioner's fund with chargementcaissepraticien. It returns False without writing when
    ''' identtableprat has no row.
    ''' </summary>
    Public Function setOptionsPraticien(optionsPraticien As optionsPraticienStr) As Boolean

        rs = bdd.OpenRecordset("select * from praticien where idps =" & identtableprat)

        If rs.EOF Then
            Return False
        Else

            rs.Edit()

            rs.Fields.Item("gestionCCAM").Value = optionsPraticien.gestionCCAM
            rs.Fields.Item("gestionNGAP").Value = optionsPraticien.gestionNGAP
            rs.Fields.Item("utilisationSTS").Value = optionsPraticien.utilisationSTS
            rs.Fields.Item("stsassistanceauto").Value = optionsPraticien.stsassistanceauto
            rs.Fields.Item("stsaffichageinformation").Value = optionsPraticien.stsaffichageinformation
            rs.Fields.Item("gestionexecutant").Value = optionsPraticien.gestionexecutant
            rs.Fields.Item("caisseexecutant").Value = optionsPraticien.caisseexecutant

            rs.Fields.Item("detailoptionRechCCAM").Value = optionsPraticien.detailoptionRechCCAM
            rs.Fields.Item("detailcadrerechccam").Value = optionsPraticien.detailcadrerechccam
            rs.Fields.Item("defautcodeactivite").Value = optionsPraticien.defautcodeactivite
            rs.Fields.Item("defautcodephase").Value = optionsPraticien.defautcodephase

            rs.Update()

            gestionCCAM = optionsPraticien.gestionCCAM
            gestionNGAP = optionsPraticien.gestionNGAP
            gestionExecutant = optionsPraticien.gestionexecutant

            chargementcaissepraticien()
            Return True

        End If

    End Function

    ''' <summary>
    ''' Reads the first practitioner card with the PIN entered. An &amp;HF004 status gets a single
    ''' retry after a pause, and the reader's date is logged if the retry also fails. The final
    ''' status decides codepinOK and the result. The result is False only for the three card errors
    ''' handled below, so True does not by itself mean the PIN was accepted.
    ''' </summary>
    Public Function lireCartePS_CodePin(codePinEntree As String) As Boolean

        Dim v_lng As Integer
        Dim d As New Microsoft.VisualBasic.Compatibility.VB6.FixedLengthString(255)
        Dim dateLecteur As String = ""
        ' A blank entry is sent as a single null character instead of an empty string.
        If Trim(codePinEntree) = "" Then
            codepin = vbNullChar
        Else
            codepin = codePinEntree
        End If
        ' enlecturecps is -1 only while the card call runs. verifier_cps_relecture_manuelle tests
        ' it to refuse a manual reread during a read.
        enlecturecps = -1

        tb = Space(64000)
        v_lng = FISISV_LireCartePS(G_resCPS, G_resVitale, codepin)

        Dim autoriserErreurDoubleLecteur As Boolean = False
        If GetPrivateProfileInt("general", "autoriserErreurDoubleLecteur", 0, tcecini) = 1 Then autoriserErreurDoubleLecteur = True

        ' With autoriserErreurDoubleLecteur set to 1 in the INI, a first &HF004 is treated as
        ' success, which skips the retry and goes straight to accesAdr.lireCartePS.
        If v_lng = &HF004 And autoriserErreurDoubleLecteur Then v_lng = 0

        TrapError(v_lng)

        enlecturecps = 0

        If v_lng <> 0 Then
            interface_entree_generale_librairie.Log("Erreur retournée par lire carte CPS sur saisie code pin : " & Trim(Str(v_lng)))
            If v_lng = &HF004 Then
                ' v_lng doubles as the loop counter for a pause of 20001 DoEvents calls, and is
                ' reset afterwards so it holds only the retry's status.
                For v_lng = 0 To 20000
                    System.Windows.Forms.Application.DoEvents()
                Next v_lng
                v_lng = 0
                enlecturecps = -1
                tb = Space(64000)
                v_lng = FISISV_LireCartePS(G_resCPS, G_resVitale, codepin)
                TrapError(v_lng)
                enlecturecps = 0
                If v_lng <> 0 Then
                    ' Only a second failure fetches the reader date into the fixed buffer, and the
                    ' case &HF004 below compares that date with today's.
                    FISISV_LireDateLecteur(G_resVitale, d.Value, 255)
                    dateLecteur = Trim(d.Value)
                    interface_entree_generale_librairie.Log("Erreur retournée par lire carte CPS 2e fois sur saisie code pin : " & Trim(Str(v_lng)))
                    ' dateLecteur is laid out as year in characters 1-4, month in 5-6, day in 7-8, hours
                    ' in 9-10 and minutes in 11-12. It is rebuilt here as day/month/year
                    ' hours:minutes.
                    interface_entree_generale_librairie.Log("Date et heure du lecteur : " & Mid(dateLecteur, 7, 2) & "/" & Mid(dateLecteur, 5, 2) & "/" & Mid(dateLecteur, 1, 4) & " " &
                                Mid(dateLecteur, 9, 2) & ":" & Mid(dateLecteur, 11, 2))
                Else
                    ' The card data is loaded through accesAdr only after a successful read,
                    ' either first time or on the retry.
                    accesAdr.lireCartePS(G_resCPS, G_resVitale, codepin)
                End If
            End If
        Else
            accesAdr.lireCartePS(G_resCPS, G_resVitale, codepin)
        End If

        ' The PIN is wiped after use whatever the outcome, so the next read must supply it again.
        codepin = vbNullChar

        Select Case v_lng

            Case &HF002 ' carte bloquée
                MsgBox("Votre carte a été bloquée" & vbLf & vbCr & "Veuillez utiliser le Gestionnaire de la Carte CPS et y rentrer le code de Déblocage afin de pouvoir l'utiliser à nouveau")
                codepinOK = False
                Return False
            Case &HF004 ' carte non lue

                ' This case is reached only when the retry also returned &HF004, so dateLecteur holds the
                ' reader date read just above. The dates are shown only when the reader date
                ' differs from the computer date.
                If VB6.Format(Now, "dd/mm/yyyy") = Mid(dateLecteur, 7, 2) & "/" & Mid(dateLecteur, 5, 2) & "/" & Mid(dateLecteur, 1, 4) Then
                    MsgBox("Votre carte semble inutilisable." & vbLf & vbCr & "Vérifiez le sens de la carte ainsi que sa validité " &
                                    "avant de continuer." & vbCrLf &
                           "Vérifiez également la date de votre lecteur SESAM-Vitale.")
                Else
                    MsgBox("Votre carte semble inutilisable." & vbLf & vbCr & "Vérifiez le sens de la carte ainsi que sa validité " &
                           "avant de continuer." & vbCrLf &
                           "Vérifiez également la date de votre lecteur SESAM-Vitale : " & Mid(dateLecteur, 7, 2) & "/" & Mid(dateLecteur, 5, 2) & "/" & Mid(dateLecteur, 1, 4) & vbCrLf &
                           "Date du jour de l'ordinateur : " & VB6.Format(Now, "dd/mm/yyyy"))
                End If
                codepinOK = False
                Return False
            Case &HF003 ' Code porteur invalide
                MsgBox("Attention code porteur invalide" & vbLf & vbCr & "Vérifiez-le et réessayez" & vbLf & vbCr &
                        "Attention vous risquez de bloquer votre carte au bout de trois tentatives" & vbLf & vbCr &
                        "Sinon annulez l'opération")
                codepinOK = False
                Return False
            ' &HF001 leaves codepinOK as it was and returns True.
            Case &HF001 ' click clock

            Case &H0 ' tout se passe bien
                cpspresente = -1
                codepinOK = True
            ' Any other non-zero status clears codepinOK but still returns True, so callers must
            ' check codepinOK as well as the result.
            Case Else
                codepin = vbNullChar
                codepinOK = False
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Reads a second practitioner card into G_resCPS2, and its ADR data is loaded only when the
    ''' read returns 0. The status then sets codepin2OK: &amp;HF002 and &amp;HF004 share one message
    ''' and return False, &amp;HF003 returns False silently, and other non-zero codes clear
    ''' codepin2OK yet return True.
    ''' </summary>
    Public Function lireCartePS_CodePin2(codePinEntree As String) As Boolean
        If Trim(codePinEntree) = "" Then
            codePinEntree = vbNullChar
        Else
            codepin2 = codePinEntree
        End If
        enlecturecps2 = -1
        tb = Space(64000)
        Dim v_lng As Integer
        v_lng = FISISV_LireCartePS(G_resCPS2, G_resVitale, CStr(codepin2))
        If v_lng = 0 Then
            Call accesAdr.lireCartePS(G_resCPS2, G_resVitale, codepin2)
        End If
        ' codepin2 is reset to a null character right after the read, whatever the result.
        codepin2 = Chr(0)

        TrapError(v_lng)

        enlecturecps = 0

        Select Case v_lng

            Case &HF002, &HF004 ' carte bloquée
                MsgBox("Votre carte semble invalidée." & vbLf & vbCr & "Vérifiez-la avant de continuer." & vbCrLf &
                       "Vérifiez également la date de votre lecteur SESAM-Vitale.")
                codepin2OK = False
                Return False

            Case &HF003 ' Code porteur invalide
                codepin2OK = False
                Return False
            Case &HF001 ' click clock

            Case &H0 ' tout se passe bien
                codepin2OK = True
            Case Else
                codepin2 = Chr(0)
                codepin2OK = False
        End Select

        Return True

    End Function

    ''' <summary>
    ''' Logs a practitioner in without a card. When recherche_ps_manuel finds a match, situation 1
    ''' is loaded through charger_cps_manuelle and the same globals as for a card are reloaded. The
    ''' name is saved as lastcps in tcecini. On failure nothing is loaded and
    ''' pasdemessagecpsnonpresente is cleared.
    ''' </summary>
    Public Function chargeCPSManuelle(nom As String, mot_de_passe As String) As Boolean

        If recherche_ps_manuel(nom, mot_de_passe) > 0 Then
            charger_cps_manuelle(1)
            cpsmanuelle = -1
            situec = 1
            chargementprestanuitferie()
            chargementcaissepraticien()
            ChargementOptionsPraticien()
            detlibspe()
            WritePrivateProfileString("general", "lastcps", nom, tcecini)
            typps = dettypps(situcps(situec).Fields(13))
            pasdemessagecpsnonpresente = True
            Return True
        Else
            pasdemessagecpsnonpresente = False
            Return False
        End If

    End Function

    ''' <summary>
    ''' Sets the global typeTLA from the configuration of the current TLA. TLA_130 and
    ''' getListeFseTLA_Auto depend on that value, so this call must come first.
    ''' </summary>
    Public Function verifierTLAValide() As Boolean
        typeTLA = TLAmod.TLA_ConfigTLA(TLA_IdentifierCourant())

        If typeTLA = TLAmod.eConfigTLA.eConfigTLA_NADA Then
            Return False
        Else
            Return True
        End If
    End Function

    ''' <summary>
    ''' identPraticien is a 0-based position in rsPraticien, not an idps. The recordset is rewound
    ''' and moved that many rows, and that row's idps is passed on.
    ''' </summary>
    Public Function TLA_FonctionsAutorisees(identPraticien As Integer, bAvecVerifTLA As Boolean, bAvecVerifPraticien As Boolean) As Short

        rsPraticien.MoveFirst()
        rsPraticien.Move(identPraticien)
        Return TLAmod.TLA_FonctionsAutorisees(rsPraticien.Fields("idps").Value, bAvecVerifTLA, bAvecVerifPraticien)

    End Function

    ''' <summary>
    ''' Allows a manual reread only when a reader is installed and neither a card read nor a Vitale
    ''' read is in progress. nomcps is set to "####" first, even when the answer is False.
    ''' </summary>
    Public Function verifier_cps_relecture_manuelle() As Boolean

        nomcps = "####"

        If pasdelecteur <> 0 Then

            MsgBox("Mais il n'y a pas de lecteur installé sur ce poste !")

            Return False

        End If

        ' The flags hold 0 or -1, so the bitwise Or is 0 only when all three are 0.
        If (enlecturevit Or enlecturecps Or pasdelecteur) = 0 Then

            Return True

        Else

            Return False

        End If

    End Function

    Public Function lire_carte_ps(ByRef contrtim As System.Windows.Forms.Timer, ByRef enleveCPS As Boolean, ByRef nouveau_praticien As Boolean, ByRef nbSitu As Integer) As Boolean

        lire_carte_ps = vbcartecps.lire_carte_ps(contrtim, enleveCPS, nouveau_praticien, nbSitu)

    End Function
    Public Sub lire_carte_ps2(ByRef contrtim As System.Windows.Forms.Timer, ByRef nouvelle_lecture As Boolean)

        vbcartecps.lire_carte_ps2(contrtim, nouvelle_lecture)

    End Sub

    Public Function getCaisseExecutant() As Short
        Return CaisseExecutant
    End Function

    Public Function CPSCS_EstOK() As Boolean

        Return TLAmod.CPSCS_EstOK

    End Function

    ''' <summary>
    ''' Depends on typeTLA having been set by verifierTLAValide.
    ''' </summary>
    Public Function TLA_130() As Boolean
        If typeTLA = TLAmod.eConfigTLA.eConfigTLA_130 Then
            Return True
        Else
            Return False
        End If
    End Function

    ''' <summary>
    ''' For a DRE invoice only, looks up the AMO end date of the current patient, or falls back to
    ''' date_de_reference_AMC when rech_date_AMO does not return 1. It then searches the
    ''' complementary organisation for that date. It returns True only when recherche_OC succeeds
    ''' and enriched sheets are switched off.
    ''' </summary>
    Public Function verifierDreXML(ByRef facxml As facturexml) As Boolean
        If Not facxml.ident.DRE Then Return False

        Dim datefinamo As Date
        Dim i As Short
        Dim cox As String = ""
        Dim lca As String = ""
        Dim rgt As String = ""
        Dim prioritetl130 As Boolean
        Dim ndossncm As Short


        i = rech_date_AMO(date_de_reference_AMO, facfse.ident.datpres, facfse.ident.datfse, typps, situcps(situec).Fields(13), prioritetl130, date_de_reference_AMO, datefinamo, VITALE.assure.Fields(VITALE_CODE_REGIME))

        If i <> 1 Then datefinamo = date_de_reference_AMC

        ' choix dates extrêmes AMO-AMC
        If recherche_OC(benec, datefinamo, RTrim(facxml.ident.contratcomp), VITALE.assure.Fields(VITALE_CODE_REGIME), VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), _
                        VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), facxml.ident.routagecomp, cox, lca, rgt, widentct, ndossncm) Then

            If Not ssvfse.utiliserFseEnrichie Then

                Return True
            End If
        End If

        Return False


    End Function


    ''' <summary>
    ''' Returns the 0-based positions in rsfse of sheets still waiting for TLA processing: state
    ''' null or 0 and not cancelled. Under the 1.30 TLA configuration, only invoices of type 1 with
    ''' no associated DRE are kept. Rows in states 0, 1 and 0 give positions 0 and 2. The shared
    ''' rsfse is left at EOF.
    ''' </summary>
    Public Function getListeFseTLA_Auto() As List(Of Integer)

        Dim listeFseTLA As New List(Of Integer)

        If rsfse.EOF And rsfse.BOF Then Return listeFseTLA

        rsfse.MoveFirst()

        ' i counts every row, kept or not, so each value in the list is a row position in rsfse.
        Dim i As Short = 0

        While Not rsfse.EOF

            If interface_entree_generale_librairie.NullDonneZero(rsfse.Fields.Item("SDES_ETAT_TLA")) = 0 And Not rsfse.Fields.Item("SDES_ANNULEE").Value Then   ' uniquement TLA non traité

                If typeTLA = TLAmod.eConfigTLA.eConfigTLA_130 Then
                    If rsfse.Fields.Item("SDES_TYPE_FACTURE").Value = 1 And interface_entree_generale_librairie.NullDonneZero(rsfse.Fields.Item("SDES_NO_DRE_ASSOCIEE")) = 0 Then  ' uniquement les non dre de la TLA 1.30

                        listeFseTLA.Add(i)


                    End If
                Else

                    listeFseTLA.Add(i)

                End If

            End If


            rsfse.MoveNext()

            i += 1

        End While

        Return listeFseTLA

    End Function

    ''' <summary>
    ''' The practitioner's kind for a specialty code: R, A, B or H.
    ''' </summary>
    Public Function dettypps(ByVal specia As Short) As String
        Return vbcartecps.dettypps(specia)
    End Function

    ''' <summary>
    ''' Maps the letter returned by dettypps for the current situation's specialty to a typeCps
    ''' value. Any other letter gives NonDefini.
    ''' </summary>
    Public Function getTypeCpsActuelle() As typeCps

        Select Case dettypps(situcps(situec).Fields(13))
            Case "R"
                Return typeCps.Prescripteur
            Case "A"
                Return typeCps.Auxiliaire
            Case "B"
                Return typeCps.Biologiste
            Case "H"
                Return typeCps.Pharmacien
            Case Else
                Return typeCps.NonDefini
        End Select

    End Function

    ''' <summary>
    ''' index is a 0-based position in rsPraticien. A negative index returns -1 without moving the
    ''' recordset.
    ''' </summary>
    Public Function getIdentPraticien(index As Integer) As Integer

        If index < 0 Then Return -1

        rsPraticien.MoveFirst()
        rsPraticien.Move(index)

        Return rsPraticien.Fields("idps").Value

    End Function

    ''' <summary>
    ''' Builds a query over stored care sheets joined to the practitioner and the sent batch. Each
    ''' filter in optionsSelectionFse adds a clause combined with AND through AddWhereClause. The
    ''' type and status groups are first combined with OR inside their own fragment and then ANDed
    ''' in. Each fragment is passed once more with DBNull.Value arguments before it is used.
    ''' </summary>
    Public Function getFeuillesDeSoins(optionsSelectionFse As optionsSelectionFseStr) As DAO.Recordset

        Dim requete_select As String = ""
        Dim tmp As String = "SELECT stockage_DES.*, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE, praticien.nomps, praticien.prenomps " &
                            "FROM (stockage_DES LEFT JOIN praticien ON stockage_DES.SDES_CODE_PRATICIEN = praticien.idps) LEFT JOIN ENVOI_LOT ON stockage_DES.SDES_NO_LOT = ENVOI_LOT.ENV_CODE "

        ' The location filter is always added. TLA mode keeps only TLA sheets, and otherwise TLA
        ' and TMP sheets are excluded while null locations are kept.
        If optionsSelectionFse.fse_Tla Then
            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(SDES_emplacement_facture = 'TLA')")
        Else
            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(SDES_emplacement_facture is null or (SDES_emplacement_facture <> 'TLA' AND SDES_emplacement_facture <> 'TMP'))")
        End If

        If optionsSelectionFse.pour_praticien >= 0 Then

            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_CODE_PRATICIEN = " & optionsSelectionFse.pour_praticien & ")")

            ' In replacement mode, the current practitioner sees only the sheets emitted under the
            ' replaced practitioner's number and key.
            If moderemplacement And optionsSelectionFse.pour_praticien = identtableprat Then
                requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_NO_EMETTEUR = '" & identremplace & cleidentremplace & "')")
            End If
        End If

        If Len(optionsSelectionFse.nomPatient) > 0 Then
            ' Without a space the text is a name prefix. With a space, for example "ABC DEF", a
            ' row matches when its name starts with "ABC DEF", or when its name starts with "ABC"
            ' and its first name starts with "DEF". The split is at the last space.
            If InStrRev(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.nomPatient), " ") = 0 Then
                requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_NOMPATIENT like '" & interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.nomPatient) & "*')")
            Else
                requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "((stockage_DES.SDES_NOMPATIENT like '" & interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.nomPatient) & "*') OR (stockage_DES.SDES_NOMPATIENT like '" _
                        & Left(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.nomPatient), (InStrRev(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.nomPatient), " ") - 1)) & "*' and stockage_DES.SDES_PRENOMPATIENT like '" _
                    & Right(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.nomPatient), Len(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.nomPatient)) - InStrRev(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.nomPatient), " ")) & _
                  "*'))")
            End If
        End If

        If Len(optionsSelectionFse.numSecSoc) > 0 Then
            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_NOSECU like '" & interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numSecSoc) & "*')")
        End If

        ' A number greater than 0 matches the sheet code, the TLA invoice number or the associated
        ' sheet number. Val stops at the first non-digit, so "12A" searches for 12.
        If Len(optionsSelectionFse.numFse) > 0 And Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numFse)) > 0 Then
            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_CODE =" & Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numFse)) &
                            " or stockage_DES.SDES_NO_FACT_TLA =" & Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numFse)) &
                            " or stockage_DES.SDES_NO_FSE_ASSOCIEE =" & Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numFse)) & ")")
        End If

        If Len(optionsSelectionFse.numLot) > 0 Then
            If Not optionsSelectionFse.fse_Tla Then
                ' Mode 1 matches only the sheet's own batch number. In the other mode, text whose
                ' Val is 0, such as "A12", is compared upper-cased with the DRE batch number, and
                ' a number matches either the sheet's batch or the batch number in the ARL.
                If optionsSelectionFse.modeRechercheLot = 1 Then
                    requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_NO_LOT = " & Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numLot)) & ")")
                Else
                    If Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numLot)) = 0 Then
                        requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(ENVOI_LOT.ENV_ARL_NO_LOT_DRE = '" & UCase(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numLot)) & "')")
                    Else
                        requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_NO_LOT = " & Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numLot)) &
                                " or ENVOI_LOT.ENV_ARL_NO_LOT = " & Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numLot)) & ")")
                    End If
                End If
            Else
                ' For TLA sheets the lot value is a prefix of the TLA serial number.
                requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_NO_SERIE_TLA like '" & Val(interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.numLot)) & "*')")
            End If
        End If

        If Len(optionsSelectionFse.dateFse) > 0 Then
            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_DATFSE like '" & interface_entree_generale_librairie.PrepareForSQL(optionsSelectionFse.dateFse) & "*')")
        End If

        If Not optionsSelectionFse.selectionToutesFse Then
            Dim sousrequete_type As String = ""
            If Not optionsSelectionFse.fse_Tla Then
                If optionsSelectionFse.selectionSecuriseOuSsVitale Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR", "(stockage_DES.SDES_TYPE_FSE = 'E' OR stockage_DES.SDES_TYPE_FSE = 'S')")
                End If
                If optionsSelectionFse.selectionNonSecuriseOuDegrades Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR", "(stockage_DES.SDES_TYPE_FSE = 'I' OR stockage_DES.SDES_TYPE_FSE = 'G')")
                End If
                If optionsSelectionFse.selectionDesynchronisees Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR", "(stockage_DES.SDES_TYPE_FSE = 'D')")
                End If
                sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, DBNull.Value, DBNull.Value)
                If Len(sousrequete_type) > 0 Then
                    requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", sousrequete_type)
                End If

                sousrequete_type = ""
                If optionsSelectionFse.selectionNonSignees Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR",
                                                "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_FSE_SIGNEE = 0 AND stockage_DES.SDES_TRANSMISE = 0 AND stockage_DES.SDES_ARL = 0)")
                End If
                If optionsSelectionFse.selectionSignees Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR",
                                                "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_FSE_SIGNEE <> 0 AND stockage_DES.SDES_TRANSMISE = 0 AND stockage_DES.SDES_ARL = 0)")
                End If
                If optionsSelectionFse.selectionTransEnCours Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR", "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_TRANSMISE <> 0 AND stockage_DES.SDES_ARL = 0)")
                End If

                ' The processed group also takes cancelled sheets marked as handled manually, and
                ' the refused group takes cancelled sheets awaiting manual handling that are not
                ' yet handled.
                If optionsSelectionFse.selectionTraitees Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR",
                                                "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_ARL <> 0 AND stockage_DES.SDES_ACCEPTEE <> 0)")
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR",
                                                "(SDES_ANNULEE <> 0 AND SDES_TRAITEMAN <> 0)")
                End If
                If optionsSelectionFse.selectionRefusees Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR",
                                                "(stockage_DES.SDES_ANNULEE = 0 and stockage_DES.SDES_ARL <> 0 AND stockage_DES.SDES_ACCEPTEE = 0)")
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR",
                                                "(SDES_ANNULEE <> 0 AND SDES_ATRAITERMAN <> 0 AND SDES_TRAITEMAN = 0)")
                End If

                sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, DBNull.Value, DBNull.Value)
                If Len(sousrequete_type) > 0 Then
                    requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", sousrequete_type)
                End If
            Else

                ' In TLA mode cancelled sheets are always excluded. The non-signed choice matches
                ' state null or 0, and the signed choice matches state 1.
                requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(stockage_DES.SDES_ANNULEE = False)")

                sousrequete_type = ""
                If optionsSelectionFse.selectionNonSignees Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR", "(stockage_DES.SDES_ETAT_TLA is null OR stockage_DES.SDES_ETAT_TLA = 0)")
                End If
                If optionsSelectionFse.selectionSignees Then
                    sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, "OR", "(stockage_DES.SDES_ETAT_TLA = 1)")
                End If

                sousrequete_type = interface_entree_generale_librairie.AddWhereClause(sousrequete_type, DBNull.Value, DBNull.Value)
                If Len(sousrequete_type) > 0 Then
                    requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", sousrequete_type)
                End If
            End If
        End If

        requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, DBNull.Value, DBNull.Value)

        If Len(requete_select) > 0 Then
            tmp += " WHERE " & requete_select & " ORDER BY SDES_CODE"
        End If

        Return bdd.OpenRecordset(tmp, DAO.RecordsetTypeEnum.dbOpenDynaset)

    End Function

    ''' <summary>
    ''' Builds the batch list query on base_envoi. The chosen states and the two ARL choices are
    ''' combined with OR, then ANDed with the prefix filters on practitioner name and emitter and
    ''' with the batch number. The ARL choices pair the ARL-received state with ENV_ACCEPTE True or
    ''' False, and the manual-handling choice keeps only unaccepted batches.
    ''' </summary>
    Public Function getLots(etatsASelectionner As List(Of EtatLot), arlPositif As Boolean, arlNegatif As Boolean, praticien As String, idPraticien As String, noLot As String) As DAO.Recordset

        Dim requete_select_sous_chaine As String = ""
        Dim requete_select As String = ""
        Dim tmp As String = "SELECT DISTINCTROW ENVOI_LOT.ENV_CODE, ENVOI_LOT.ENV_ARL_PROV, ENVOI_LOT.NB_TRANS, ENVOI_LOT.ENV_REGROUP_FIC, ENVOI_LOT.ENV_ARL_NO_LOT, ENVOI_LOT.ENV_ARL_NO_LOT_DRE  " &
                    ",ENVOI_LOT.ENV_DATE_ENVOI, ENVOI_LOT.ENV_NOM_PRAT, ENVOI_LOT.ENV_NBRE_FSE, ENVOI_LOT.ENV_ETAT, ENVOI_LOT.ENV_ACCEPTE, ENVOI_LOT.ENV_FSE_MAJ," &
                    "ENVOI_LOT.ENV_DATE_ARL, ENVOI_LOT.ENV_DATE_RECEPT_ARL, ENVOI_LOT.ENV_RSS_SUJET, ENVOI_LOT.ENV_RSS_DEST, ENVOI_LOT.ENV_FICHIER, ENVOI_LOT.ENV_DATE_T_MANUEL, " &
                    "ENVOI_LOT.ENV_TYPE_FLUX, ENVOI_LOT.ENV_DESTINATAIRE , ARL.ARL_CODE, ARL.ARL_LIBELLE_TRAIT " &
                    "FROM ENVOI_LOT LEFT JOIN ARL ON ENVOI_LOT.ENV_CODE_ARL = ARL.ARL_CODE "

        'critères : état, ARL positif ou négatif, praticien, numéro de lot
        If etatsASelectionner.Contains(structures_publiques_fse.EtatLot.ETATLOT_AENVOYER) Then
            requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, "OR", "(ENVOI_LOT.ENV_ETAT = " & structures_publiques_fse.EtatLot.ETATLOT_AENVOYER & ")")
        End If
        If etatsASelectionner.Contains(structures_publiques_fse.EtatLot.ETATLOT_DIFFERE) Then
            requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, "OR", "(ENVOI_LOT.ENV_ETAT = " & structures_publiques_fse.EtatLot.ETATLOT_DIFFERE & ")")
        End If
        If etatsASelectionner.Contains(structures_publiques_fse.EtatLot.ETATLOT_ENVOYE) Then
            requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, "OR", "(ENVOI_LOT.ENV_ETAT = " & structures_publiques_fse.EtatLot.ETATLOT_ENVOYE & ")")
        End If
        If etatsASelectionner.Contains(structures_publiques_fse.EtatLot.ETATLOT_ENVOIEC) Then
            requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, "OR", "(ENVOI_LOT.ENV_ETAT = " & structures_publiques_fse.EtatLot.ETATLOT_ENVOIEC & ")")
        End If
        If etatsASelectionner.Contains(structures_publiques_fse.EtatLot.ETATLOT_TRAITEMANUELLEMENT) Then
            requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, "OR", "(ENVOI_LOT.ENV_ETAT = " & structures_publiques_fse.EtatLot.ETATLOT_TRAITEMANUELLEMENT & ")")
        End If
        If etatsASelectionner.Contains(structures_publiques_fse.EtatLot.ETATLOT_ATRAITERMANUELLEMENT) Then
            requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, "OR", "(ENVOI_LOT.ENV_ETAT = " & structures_publiques_fse.EtatLot.ETATLOT_ATRAITERMANUELLEMENT & " AND ENVOI_LOT.ENV_ACCEPTE = False)")
        End If

        If arlPositif Then
            requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, "OR", "(ENVOI_LOT.ENV_ETAT = " & structures_publiques_fse.EtatLot.ETATLOT_ARLRECU & " AND ENVOI_LOT.ENV_ACCEPTE = True)")
        End If
        If arlNegatif Then
            requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, "OR", "(ENVOI_LOT.ENV_ETAT = " & structures_publiques_fse.EtatLot.ETATLOT_ARLRECU & " AND ENVOI_LOT.ENV_ACCEPTE = False)")
        End If
        requete_select_sous_chaine = interface_entree_generale_librairie.AddWhereClause(requete_select_sous_chaine, DBNull.Value, DBNull.Value)

        If Len(requete_select_sous_chaine) > 0 Then
            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", requete_select_sous_chaine)
        End If

        If Len(praticien) > 0 Then
            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(ENVOI_LOT.ENV_NOM_PRAT like '" & interface_entree_generale_librairie.PrepareForSQL(praticien) & "*')")
        End If
        If Len(idPraticien) > 0 Then
            requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(ENVOI_LOT.ENV_NO_EMETTEUR like '" & interface_entree_generale_librairie.PrepareForSQL(idPraticien) & "*')")
        End If
        If Len(noLot) > 0 Then
            ' As in getFeuillesDeSoins, text whose Val is 0 is compared upper-cased with the DRE
            ' batch number, while a number matches the batch code or the ARL batch number.
            If Val(interface_entree_generale_librairie.PrepareForSQL(noLot)) = 0 Then
                requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(ENV_ARL_NO_LOT_DRE = '" & UCase(interface_entree_generale_librairie.PrepareForSQL(noLot)) & "')")
            Else
                requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, "AND", "(ENV_CODE = " & Val(interface_entree_generale_librairie.PrepareForSQL(noLot)) & " OR ENV_ARL_NO_LOT = " & Val(interface_entree_generale_librairie.PrepareForSQL(noLot)) & ")")
            End If

        End If

        requete_select = interface_entree_generale_librairie.AddWhereClause(requete_select, DBNull.Value, DBNull.Value)

        If Len(requete_select) > 0 Then
            tmp = tmp & " WHERE " & requete_select
        End If

        tmp += " ORDER by ENV_CODE"

        Return base_envoi.OpenRecordset(tmp)

    End Function

    ''' <summary>
    ''' The mode is the 24th character of ENV_REGROUP_FIC, upper-cased, so "d" there gives "D". When
    ''' that character is not D or T, ENV_TYPE_FLUX is used, and an empty string comes back if
    ''' neither gives D or T.
    ''' </summary>
    Public Function getModeLot(ByRef rsListeLot As DAO.Recordset) As String

        Dim modeLot As String = ""

        Select Case UCase(Mid(interface_entree_generale_librairie.NullDonneVide(rsListeLot.Fields.Item("ENV_REGROUP_FIC")), 24, 1))

            Case "D"
                modeLot = "D"
            Case "T"
                modeLot = "T"

            Case Else
                ' si le caractère est vide on regarde alors l'ancien champ
                If interface_entree_generale_librairie.NullDonneVide(rsListeLot.Fields.Item("ENV_TYPE_FLUX")) = "D" Then
                    modeLot = "D"
                ElseIf interface_entree_generale_librairie.NullDonneVide(rsListeLot.Fields.Item("ENV_TYPE_FLUX")) = "T" Then
                    modeLot = "T"
                Else
                    modeLot = ""
                End If

        End Select

        Return modeLot

    End Function

    ''' <summary>
    ''' Picks the number to display for a sheet. A non-zero TLA invoice number comes first. Next,
    ''' for a DRE (type 2), the associated sheet number when it is non-zero. Otherwise the sheet's
    ''' own SDES_CODE is used.
    ''' </summary>
    Public Function getCodeAssocieFse(ByRef rsfse As DAO.Recordset) As String

        ' si la fse est une dre : affiche le n° FSE ou facture associée
        If interface_entree_generale_librairie.NullDonneZero(rsfse.Fields.Item("SDES_NO_FACT_TLA")) <> 0 Then

            Return rsfse.Fields.Item("SDES_NO_FACT_TLA").Value

        Else

            If interface_entree_generale_librairie.NullDonneZero(rsfse.Fields.Item("SDES_TYPE_FACTURE")) = 2 Then  ' C'est une DRE

                If interface_entree_generale_librairie.NullDonneZero(rsfse.Fields.Item("SDES_NO_FSE_ASSOCIEE")) <> 0 Then
                    Return rsfse.Fields.Item("SDES_NO_FSE_ASSOCIEE").Value

                Else ' sans n° de FSE associée

                    Return rsfse.Fields.Item("SDES_CODE").Value

                End If

            Else ' Warning, c'est peut etre un code fse envoyé tlanonautomatique, ce code change après envoi du lot vers la vraie fse.
                Return rsfse.Fields.Item("SDES_CODE").Value
            End If
        End If

    End Function

    ''' <summary>
    ''' Reads the flow mode from SDES_REGROUP_LOT at position 43 for a DRE (type 2) and at position
    ''' 21 for other types except 3. Type 3 always falls through to the SDES_TYPE_FLUX column. The
    ''' result is "D", "T" or an empty string.
    ''' </summary>
    Public Function getModeFse(ByRef rsfse As DAO.Recordset) As String

        Dim modeFse As String = ""
        Dim type_flux As String = ""

        ' mode lot par défaut * 
        If interface_entree_generale_librairie.NullDonneZero(rsfse.Fields.Item("SDES_TYPE_FACTURE")) = 2 Then
            modeFse = UCase(Mid(interface_entree_generale_librairie.NullDonneVide(rsfse.Fields.Item("SDES_REGROUP_LOT")), 43, 1))
        ElseIf interface_entree_generale_librairie.NullDonneZero(rsfse.Fields.Item("SDES_TYPE_FACTURE")) = 3 Then
            modeFse = ""
        Else
            modeFse = UCase(Mid(interface_entree_generale_librairie.NullDonneVide(rsfse.Fields.Item("SDES_REGROUP_LOT")), 21, 1))
        End If

        Select Case modeFse

            Case "D"
                type_flux = "D"
            Case "T"
                type_flux = "T"

            Case Else
                ' si le caractère est vide on regarde alors l'ancien champ
                If videsinull(rsfse.Fields.Item("SDES_TYPE_FLUX")) = "T" Then
                    type_flux = "T"
                ElseIf videsinull(rsfse.Fields.Item("SDES_TYPE_FLUX")) = "D" Then
                    type_flux = "D"
                Else
                    type_flux = ""
                End If

        End Select

        Return type_flux

    End Function

    ''' <summary>
    ''' Pass-through calls to TLAmod for screens that use this module.
    ''' </summary>
    Public Function TLA_IdentifierCourant() As Integer
        Return TLAmod.TLA_IdentifierCourant
    End Function

    Public Function TLA_LibelleTypeFonctionnel(typefonct As String) As String
        Return TLAmod.TLA_LibelleTypeFonctionnel(typefonct)
    End Function

    Public Function TLA_CreerNouveau() As Integer
        Return TLAmod.TLA_CreerNouveau
    End Function

    Public Sub TLA_DefinirTrancheFSE(ByRef tranche As Short)

        TLAmod.TLA_DefinirTrancheFSE(tranche)

    End Sub

    Public Function TLA_CompterInfosStockees() As Integer
        Return TLAmod.TLA_CompterInfosStockees()
    End Function

    ''' <summary>
    ''' One replacement link as returned by getListeCPSRemplacants.
    ''' </summary>
    Public Class cpsRemplacantStr

        Public identifiantRemplacant As String
        Public situationRemplacant As String

    End Class

    ''' <summary>
    ''' Lists the replacing cards linked to a replaced practitioner and situation, sorted by
    ''' identifier and then situation. identRemplace is an Integer but is quoted into a text
    ''' comparison. A freshly opened recordset is already on its first row, so the loop needs no
    ''' MoveFirst.
    ''' </summary>
    Public Function getListeCPSRemplacants(identRemplace As Integer, situationRemplacee As Short) As List(Of cpsRemplacantStr)

        Dim listeCpsRemplacant As New List(Of cpsRemplacantStr)

        sqlstr = "select * from remplacant where identremplace='" & identRemplace & "' and situationremplace=" & Trim(Str(situationRemplacee)) & " order by identremplacant, situationremplacant"

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)

        If Not (rs.EOF And rs.BOF) Then

            While Not rs.EOF

                Dim cpsR As New cpsRemplacantStr

                cpsR.identifiantRemplacant = rs.Fields.Item("identremplacant").Value
                cpsR.situationRemplacant = rs.Fields.Item("situationremplacant").Value

                listeCpsRemplacant.Add(cpsR)

                rs.MoveNext()

            End While

        End If

        Return listeCpsRemplacant

    End Function

    ''' <summary>
    ''' A replaced practitioner offered to a replacing card. nomPs starts as "" so a missing
    ''' praticien row leaves it empty, while prenomPs stays Nothing in that case.
    ''' </summary>
    Public Class cpsRemplaceStr

        Public identifiant As Integer
        Public identifiantRemplace As String
        Public situationRemplace As String
        Public nomPs As String = ""
        Public prenomPs As String

    End Class

    ''' <summary>
    ''' Walks the shared recordset rs, which must already hold remplacant rows, and keeps the rows
    ''' whose dates pass remplacementautoriseunjour. A row whose check throws is kept as well. Names
    ''' are looked up with the first 8 characters of identremplace together with IdPS. rs is left at
    ''' EOF.
    ''' </summary>
    Public Function getListeCPSRemplaces() As List(Of cpsRemplaceStr)

        Dim listeCpsRemplaces As New List(Of cpsRemplaceStr)

        rs.MoveFirst()
        While Not rs.EOF

            Dim remplacement_autorise As Boolean = False

            Try
                If remplacementautoriseunjour(videsinull(rs.Fields.Item("datesremplacement"))) Then
                    remplacement_autorise = True
                End If
            Catch ex As Exception
                remplacement_autorise = True
            End Try

            If remplacement_autorise Then

                Dim cpsR As New cpsRemplaceStr

                cpsR.identifiantRemplace = rs.Fields.Item("identremplace").Value
                cpsR.identifiant = rs.Fields.Item("ident").Value
                cpsR.situationRemplace = rs.Fields.Item("situationremplace").Value

                Dim stringPraticien As String
                stringPraticien = "select * from praticien where noidentfac = '" &
                                    Left(rs.Fields.Item("identremplace").Value, 8) &
                                    "' and idps=" & Trim(Str(rs.Fields.Item("IdPS").Value))

                Dim rsTemp As DAO.Recordset = bdd.OpenRecordset(stringPraticien, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                If Not (rsTemp.EOF And rsTemp.BOF) Then
                    cpsR.nomPs = rsTemp.Fields.Item("nomps").Value
                    cpsR.prenomPs = rsTemp.Fields.Item("prenomps").Value
                End If

                listeCpsRemplaces.Add(cpsR)

                rsTemp.Close()
                rsTemp = Nothing

            End If

            rs.MoveNext()

        End While

        Return listeCpsRemplaces

    End Function

    ''' <summary>
    ''' A negative identifier rewinds rs, sets moderemplacement to -99 and keeps the existing rows.
    ''' Any other identifier replaces rs with the single remplacant row of that ident, so a later
    ''' getListeCPSRemplaces sees only that row.
    ''' </summary>
    Public Sub selectionnerCPSRemplace(identifiant As Integer)

        If identifiant < 0 Then
            rs.MoveFirst()
            moderemplacement = -99
            Exit Sub
        End If

        If rs IsNot Nothing Then
            rs.Close()
            rs = Nothing
        End If

        Dim sql As String = "select * from remplacant where ident =" & identifiant & " order by ident"

        rs = bdd.OpenRecordset(sql, DAO.RecordsetTypeEnum.dbOpenDynaset)

    End Sub

    Public Sub RASconnexion(ByRef timerConnection As System.Windows.Forms.Timer)
        Transmit.RASconnexion(timerConnection)
    End Sub

    ''' <summary>
    ''' Inserts the pair of name and identifier only when it is absent. The name is trimmed both for
    ''' the lookup and for the insert, so " X " and "X" count as the same prescriber.
    ''' </summary>
    Public Sub miseAJourPrescripteur(nomPrescripteur As String, identifiantPrecripteur As Integer)

        Dim rs As DAO.Recordset

        sqlstr = "select * from prescripteur where nompresc = '" & interface_entree_generale_librairie.PrepareForSQL(Trim(nomPrescripteur)) & "' and identpresc=" & Trim(identifiantPrecripteur) & ""

        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
            sqlstr = "insert into prescripteur (nompresc,identpresc) values ('" & _
                       interface_entree_generale_librairie.PrepareForSQL(Trim(nomPrescripteur)) & "' ," & _
                       Trim(identifiantPrecripteur) & _
                       ")"

            bdd.Execute(sqlstr)
        End If

        rs.Close()
        rs = Nothing

    End Sub

    ''' <summary>
    ''' Returns the non-blank specialty labels and refills
    ''' listeIdentifiantsSpecialitesPrescripteursSNCF with their codes in the same order. Skipping
    ''' blank labels in both lists keeps position k aligned between them.
    ''' </summary>
    Public Function getListeSpecialitePrescripteursSNCF() As List(Of String)

        Dim listeSpecialitePrescripteurs As New List(Of String)

        listeIdentifiantsSpecialitesPrescripteursSNCF.Clear()

        sqlstr = "select * from specialites"

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (rs.EOF And rs.BOF) Then

            rs.MoveFirst()

            While Not rs.EOF

                If videsinull(rs.Fields("libelle")) <> "" Then

                    listeSpecialitePrescripteurs.Add(rs.Fields("libelle").Value)
                    listeIdentifiantsSpecialitesPrescripteursSNCF.Add(rs.Fields("code").Value)

                End If

                rs.MoveNext()

            End While

        End If

        rs.Close()
        rs = Nothing

        Return listeSpecialitePrescripteurs

    End Function

    ''' <summary>
    ''' index is a position in the list built by getListeSpecialitePrescripteursSNCF, and -1 clears
    ''' all three values. Specialty codes 7, 18, 19, 36, 70 and 77 set speciaprescri100 to -1.
    ''' speciaprescriRATP is -1 only when the specialty's ouvratp column is -1. The code is then
    ''' stored on the current sheet.
    ''' </summary>
    Public Sub selectSpecialitePrescripteurSNCF(index As Short)

        If index = -1 Then
            speciaprescri100 = 0
            speciaprescriRATP = 0
            facfse.ident.speciaprescripteur = 0
            Exit Sub
        End If

        Dim rs
        If (listeIdentifiantsSpecialitesPrescripteursSNCF(index) = 7) Or (listeIdentifiantsSpecialitesPrescripteursSNCF(index) = 18) _
            Or (listeIdentifiantsSpecialitesPrescripteursSNCF(index) = 19) Or (listeIdentifiantsSpecialitesPrescripteursSNCF(index) = 36) _
            Or (listeIdentifiantsSpecialitesPrescripteursSNCF(index) = 70) Or (listeIdentifiantsSpecialitesPrescripteursSNCF(index) = 77) Then
            speciaprescri100 = -1
        Else
            speciaprescri100 = 0
        End If

        sqlstr = "select ouvratp from specialites where code=" & Str(listeIdentifiantsSpecialitesPrescripteursSNCF(index)) & ""

        rs = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If rs.EOF And rs.BOF Then
            speciaprescriRATP = 0
        Else
            If zerosinull(rs.fields("ouvratp")) = -1 Then
                speciaprescriRATP = -1
            Else
                speciaprescriRATP = 0
            End If
        End If
        facfse.ident.speciaprescripteur = listeIdentifiantsSpecialitesPrescripteursSNCF(index)

    End Sub

    ''' <summary>
    ''' Returns the prescriber names sorted by name, skipping blank names, and refills
    ''' listeIdentifiantsPrescripteurs in step. A null identifier is stored as 0.
    ''' </summary>
    Public Function getListePrescripteurs() As List(Of String)

        Dim listePrescripteurs As New List(Of String)

        listeIdentifiantsPrescripteurs.Clear()

        sqlstr = "select * from prescripteur order by nompresc"

        Dim rs As DAO.Recordset = _
            bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (rs.EOF And rs.BOF) Then

            rs.MoveFirst()

            While Not rs.EOF

                If videsinull(rs.Fields.Item("nompresc")) <> "" Then

                    listePrescripteurs.Add(rs.Fields.Item("nompresc").Value)
                    listeIdentifiantsPrescripteurs.Add(zerosinull(rs.Fields.Item("identpresc")))

                End If

                rs.MoveNext()

            End While

        End If

        rs.Close()
        rs = Nothing

        Return listePrescripteurs

    End Function

    ''' <summary>
    ''' index must come from the list last returned by getListePrescripteurs.
    ''' </summary>
    Public Function getIdentifiantPrescripteur(index As Integer) As Integer

        Return listeIdentifiantsPrescripteurs.Item(index)

    End Function

    ''' <summary>
    ''' Deletes every prescriber row with this trimmed name and the identifier found at
    ''' indexPrescripteur, so duplicate copies of the same pair are removed together.
    ''' </summary>
    Public Sub supprimerPrescripteur(nomPrescripteur As String, indexPrescripteur As Integer)

        sqlstr = "delete from prescripteur where nompresc = '" & interface_entree_generale_librairie.PrepareForSQL(Trim(nomPrescripteur)) & "' and identpresc=" & Trim(Str(listeIdentifiantsPrescripteurs.Item(indexPrescripteur))) & ""
        bdd.Execute(sqlstr)

    End Sub

End Module
