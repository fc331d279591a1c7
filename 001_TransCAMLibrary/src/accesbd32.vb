Imports DAO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module accesbd32
    Public bdd As Database = Nothing

    ' Déclaration des bases pour le fichier international (mdb)
    ' et de son nom (basepatient)
    Public basepatient As String
    Public basefactu As String
    Public baseenvoi As String
    Public basemedic As String
    Public basetnb As String
    Public basebrouillon As String

    Public base_medic As Database
    Public base_tnbio As Database
    Public base_envoi As Database
    Public base_brouillon As Database
    Public snap_patient As Recordset
    Public snap_orgadest As Recordset
    Public snap_jc As Recordset
    Public noidpat As Integer
    Public snappass As Recordset
    Public dynaapp As Recordset
    ' The patient on the sheet: the teleservices' record, which the library and its host read too.
    Public Property dyna_patient As Recordset
        Get
            Return Teleservices.Vitale_declaration.dyna_patient
        End Get
        Set(value As Recordset)
            Teleservices.Vitale_declaration.dyna_patient = value
        End Set
    End Property

    ''' <summary>
    ''' Maps 1 to -1, the integer value of True in VB, and anything else to 0. For example, 1 gives
    ''' -1 and 2 gives 0, so it is the reverse of unsitrue for flags stored as 1 or 0.
    ''' </summary>
    Function truesiun(ByRef valeur) As Short
        If valeur = 1 Then
            truesiun = -1
        Else
            truesiun = 0
        End If
    End Function

    ''' <summary>
    ''' Removes every Chr(0) in the string, not only the trailing ones, by copying the other
    ''' characters one at a time. For example, "AB" &amp; Chr(0) &amp; "C" becomes "ABC", and an
    ''' empty input gives "".
    ''' </summary>
    Function videsichrz(ByRef Champ) As String
        Dim num_car As Integer
        videsichrz = ""
        For num_car = 1 To Len(Champ)
            If Mid(Champ, num_car, 1) <> Chr(0) Then
                videsichrz = videsichrz & Mid(Champ, num_car, 1)
            End If
        Next
    End Function

    ''' <summary>
    ''' Expects an object with a value member, such as a DAO Field, read late-bound. A DBNull value
    ''' becomes "", and any other value is converted to String, so callers can compare and
    ''' concatenate without Null checks.
    ''' </summary>
    Function videsinull(ByVal champbdd) As String
        If IsDBNull(champbdd.value) Then
            videsinull = ""
        Else
            videsinull = champbdd.value
        End If
    End Function

    ''' <summary>
    ''' Turns a YYYYMMDD string into a "DD/MM/YYYY" string, or DBNull when the input is blank or all
    ''' zeros (8 or 12 zeros). For example, "20240315" gives "15/03/2024". Only the first eight
    ''' characters are used, and the result is an Object so it can hold either a string or DBNull.
    ''' </summary>
    Function DateSSV2Date(ByRef d As String)
        If Len(Trim(d)) = 0 Then
            DateSSV2Date = System.DBNull.Value
        ElseIf Trim(d) = "00000000" Or Trim(d) = "000000000000" Then
            DateSSV2Date = System.DBNull.Value
        Else
            DateSSV2Date = Mid(d, 7, 2) & "/" & Mid(d, 5, 2) & "/" & Mid(d, 1, 4)
        End If
    End Function

    ''' <summary>
    ''' Reverse of videsinull for writing to the base: a zero-length string, including Nothing,
    ''' becomes DBNull, so the column is stored as Null instead of "".
    ''' </summary>
    Function nullsivide(ByVal champbdd As String)
        If Len(champbdd) = 0 Then
            nullsivide = System.DBNull.Value
        Else
            nullsivide = champbdd
        End If
    End Function
    ''' <summary>
    ''' Gives 0 when the field is Null or not numeric, otherwise its value as an Integer. The
    ''' implicit narrowing rounds halves to even, so 2.5 gives 2 and 3.5 gives 4.
    ''' </summary>
    Function zerosinull(ByVal champbdd) As Integer
        If IsDBNull(champbdd.value) Or Not IsNumeric(champbdd.value) Then
            zerosinull = 0
        Else
            zerosinull = champbdd.value
        End If
    End Function
    'UPGRADE_NOTE: Type de données zerorsinull changé de Object en Double. Cliquez ici pour plus d'informations.
    Function zerorsinull(ByVal champbdd) As Double
        ' A Null field reads as 0.
        If IsDBNull(champbdd.value) Then
            zerorsinull = 0
        ElseIf IsNumeric(champbdd.value) Then
            zerorsinull = champbdd.value
            'modif du 27 mai 2020 pour eviter la migration sur double
        ElseIf TypeOf (champbdd.value) Is String Then
            If IsNumeric(Replace(champbdd.value, ",", ".")) Then
                zerorsinull = CDbl(Replace(champbdd.value, ",", "."))
            Else
                zerorsinull = 0
            End If
        Else
            ' Any other value type is converted straight to Double.
            zerorsinull = champbdd.value
        End If
    End Function
    'UPGRADE_NOTE: Type de données zerorsivide changé de Object en Double. Cliquez ici pour plus d'informations.
    Function zerorsivide(ByVal champbdd) As Double
        ' Only the empty string (or Nothing, which VB compares as equal to "") gives 0. Any other
        ' input goes through implicit conversion to Double.
        If champbdd = "" Then
            zerorsivide = 0
        Else
            zerorsivide = champbdd
        End If
    End Function

    ''' <summary>
    ''' Accepts either a plain Boolean or a field-like object with a value member. For a field, Null
    ''' gives 0, and any value that converts to True, such as -1 or any nonzero number, gives 1.
    ''' </summary>
    Function unsitrue(ByRef champbdd) As Short
        If TypeOf champbdd Is Boolean Then
            If CBool(champbdd) Then unsitrue = 1 Else unsitrue = 0
        ElseIf IsDBNull(champbdd.value) Then
            unsitrue = 0
        ElseIf champbdd.value Then
            unsitrue = 1
        Else
            unsitrue = 0
        End If
    End Function

    ''' <summary>
    ''' Each open_ routine catches a failure and only shows its message, so the target variable
    ''' keeps its previous value and callers must not assume the base opened.
    ''' </summary>
    Public Sub open_base_patient()
        Try
            base_patient = DAODBEngine_definst.OpenDatabase(basepatient)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Sub open_base_brouillon()
        Try
            base_brouillon = DAODBEngine_definst.OpenDatabase(basebrouillon)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    Sub open_base_envoi()
        Try
            base_envoi = DAODBEngine_definst.OpenDatabase(baseenvoi)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the base in basefactu only on the first call; later calls reuse the same bdd. Every
    ''' query in this module runs on bdd, so this must run before them.
    ''' </summary>
    Sub open_bddration()
        Try
            If bdd Is Nothing Then
                bdd = DAODBEngine_definst.OpenDatabase(basefactu)
            End If
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Looks up a praticien row by name and password, doubling quotes so names with apostrophes fit
    ''' in the SQL literal. An empty password matches only rows with a Null or empty password.
    ''' Returns -1 when nothing matches, otherwise the IdPS of the first row whose situation is not
    ''' disabled in the ini file. The ini key is noidentfac followed by "desactivee", e.g.
    ''' "12345678desactivee" in section general. snappass is left open on the chosen row.
    ''' </summary>
    Function recherche_ps_manuel(ByRef mnom, ByRef mpassword) As Integer

        If mpassword = "" Then
            sqlstr = "select * from praticien where nomps='" & Replace(Trim(mnom), "'", "''") & "' and (password is null or password = '')"
        Else
            sqlstr = "select * from praticien where nomps='" & Replace(Trim(mnom), "'", "''") & "' and password='" & Replace(Trim(mpassword), "'", "''") & "'"
        End If

        snappass = bdd.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenSnapshot)

        ' EOF and BOF together mean the snapshot holds no rows.
        If snappass.EOF And snappass.BOF Then
            recherche_ps_manuel = -1
        Else
            Do
                recherche_ps_manuel = snappass.Fields("IdPS").Value
                If GetPrivateProfileint("general", videsinull(snappass.Fields("noidentfac")) & "desactivee", 0, tcecini) = 1 Then
                    ' si situation desactivee, recherche d'une autre situation
                    snappass.MoveNext()
                Else
                    Exit Do
                End If
            Loop Until snappass.EOF Or snappass.BOF

            ' si la recherche d'une situation active n'a rien donne
            ' ou s'il n'y a qu'une situation active, revenir sur la situation trouve et affichage d'un message d'erreur
            If snappass.EOF Or snappass.BOF Then
                ' Reached only when the loop ran off the end, i.e. every matching row was
                ' disabled. The first row is then taken anyway and the warning is shown. For
                ' example, with two rows where only the second is active, the second IdPS is
                ' returned with no message; with both disabled, the first IdPS comes back with the
                ' warning.
                snappass.MoveFirst()
                recherche_ps_manuel = snappass.Fields("IdPS").Value
                If GetPrivateProfileint("general", videsinull(snappass.Fields("noidentfac")) & "desactivee", 0, tcecini) = 1 Then
                    MsgBox("Attention cette situation est désactivée" & vbCrLf _
                            & "Vous ne devriez pas facturer !!")
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Opens a snapshot on bdd for the SQL or table name in clesnap and returns it through the
    ''' ByRef snapsnap.
    ''' </summary>
    Sub createsnap(ByRef clesnap As String, ByRef snapsnap As Recordset, ByRef basesnap As Database)
        snapsnap = bdd.OpenRecordset(clesnap, RecordsetTypeEnum.dbOpenSnapshot)
    End Sub

    ''' <summary>
    ''' Matches the card's holder and situation number situ to a praticien row, keyed on name
    ''' (bloc1cps field 5) and noidentfac (situcps field 8). A missing row is either refused or
    ''' created; an existing one is refreshed from the card and loads the global settings.
    ''' nouveau_praticien tells the caller which branch ran, and snappass is closed at the end.
    ''' </summary>
    Sub enregcps(ByRef situ As Integer, ByRef nouveau_praticien As Boolean)
        Dim mnom As String
        Dim mcnom As String
        sqlstr = "select * from praticien where nomps='" & Replace(Trim(bloc1cps.Fields(5)), "'", "''") & "' and noidentfac='" & Replace(Trim(situcps(situ).Fields(8)), "'", "''") & "'"
        snappass = bdd.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenDynaset)
        If snappass.EOF And snappass.BOF Then
            nouveau_praticien = True
            ' A new card or situation is refused when the ini option empechernouvellecps is 1 or
            ' in modecentredesante. Resources are released before the exception stops the caller.
            If GetPrivateProfileint("options", "empechernouvellecps", 0, tcecini) = 1 Or modecentredesante Then
                MsgBox("Cette CPS ou cette situation n'est pas autorisée : " & vbCrLf & _
                       "Transcam va être arreté...")
                Fisisv32.LibererResourcesAvantFermeture()
                Throw New Exception("CPS ou situation non autorisée")
            End If

            ' Asks again until both entries are equal. Two cancelled boxes both return "", so an
            ' empty password can be stored, which recherche_ps_manuel's empty-password query then
            ' finds.
            Do
                mnom = InputBox("Entrez votre mot de passe pour les futures utilisations")
                mcnom = InputBox("Réentrez votre mot de passe pour confirmation")
            Loop Until mnom = mcnom

            ' The insert runs in a transaction; any failure is rolled back and rethrown, so no
            ' partial row remains.
            DAODBEngine_definst.BeginTrans()
            Try
            snappass.AddNew()
            ' IdPS is read right after AddNew, before Update, so identtableprat gets the key of
            ' the row being created.
            identtableprat = snappass.Fields("IdPS").Value
            snappass.Fields("Password").Value = mnom
            snappass.Fields("nomps").Value = bloc1cps.Fields(5)
            snappass.Fields("codecivilite").Value = bloc1cps.Fields(4)
            snappass.Fields("noidentnat").Value = bloc1cps.Fields(2)
            snappass.Fields("typidentnat").Value = bloc1cps.Fields(1)
            snappass.Fields("prenomps").Value = bloc1cps.Fields(6)
            snappass.Fields("typcarteps").Value = bloc1cps.Fields(0)
            snappass.Fields("cleidentnat").Value = bloc1cps.Fields(3)
            snappass.Fields("modeexercice").Value = situcps(situ).Fields(1)
            snappass.Fields("secteuractivite").Value = situcps(situ).Fields(3)
            ' Stores the character code of the first character of situation field 0; the
            ' existing-row comparison applies Asc the same way, so the two stay comparable.
            snappass.Fields("numerosituation").Value = Asc(situcps(situ).Fields(0))
            snappass.Fields("statutexercice").Value = situcps(situ).Fields(2)
            snappass.Fields("typidentstruc").Value = situcps(situ).Fields(4)
            snappass.Fields("noidentstruc").Value = situcps(situ).Fields(5)
            snappass.Fields("cleidentstruc").Value = situcps(situ).Fields(6)
            snappass.Fields("raisonsocstruc").Value = situcps(situ).Fields(7)
            snappass.Fields("typidentfacps").Value = 0
            snappass.Fields("noidentfac").Value = situcps(situ).Fields(8)
            snappass.Fields("cleidentfac").Value = situcps(situ).Fields(9)
            snappass.Fields("noidentremplace").Value = situcps(situ).Fields(10)
            snappass.Fields("cleidentremplace").Value = situcps(situ).Fields(11)
            snappass.Fields("codconventionnel").Value = situcps(situ).Fields(12)
            snappass.Fields("specialite").Value = situcps(situ).Fields(13)
            snappass.Fields("zonetarifaire").Value = situcps(situ).Fields(14)
            snappass.Fields("zoneik").Value = situcps(situ).Fields(15)
            snappass.Fields("agrement1").Value = situcps(situ).Fields(16)
            snappass.Fields("agrement2").Value = situcps(situ).Fields(17)
            snappass.Fields("agrement3").Value = situcps(situ).Fields(18)
            snappass.Fields("habfse").Value = situcps(situ).Fields(19)
            snappass.Fields("hablot").Value = situcps(situ).Fields(20)
            snappass.Update()
            DAODBEngine_definst.CommitTrans(0)
            Catch
                DAODBEngine_definst.Rollback()
                Throw
            End Try
            ' The dynaset held no rows before the insert, so MoveFirst lands on the new row and
            ' the following Edit and reads apply to it.
            snappass.MoveFirst()
            'recuperation des infos du controleur ameli si retraite
            If typps = "R" Then
                interface_librairie.affiche_options_nouveau_praticien()
                snappass.Edit()
                snappass.Fields("depcmu").Value = False
                maj_praticien_base(snappass)
                snappass.Update()
            Else
                ' Otherwise the stored option and installation dates go to the shared controls.
                ' Null and the OLE Automation zero date both show as an empty date.
                optioncoordination.Value = videsinull(snappass.Fields("optioncoordination"))
                If IsDBNull(snappass.Fields("datepreminstall").Value) Then
                    datepreminstall.Value = ""
                ElseIf snappass.Fields("datepreminstall").Value = Date.FromOADate(0) Then
                    datepreminstall.Value = ""
                Else
                    datepreminstall.Value = snappass.Fields("datepreminstall").Value
                End If
                If IsDBNull(snappass.Fields("dateinstallsm").Value) Then
                    dateinstallsm.Value = ""
                ElseIf snappass.Fields("dateinstallsm").Value = Date.FromOADate(0) Then
                    dateinstallsm.Value = ""
                Else
                    dateinstallsm.Value = snappass.Fields("dateinstallsm").Value
                End If

            End If
        Else
            Dim modif As Boolean
            modif = False
            nouveau_praticien = False
            ' Compares the identity and situation fields from the card with the stored row.
            ' Nullable columns go through videsinull so a Null column compares as "".
            If snappass.Fields("noidentnat").Value <> bloc1cps.Fields(2) Or snappass.Fields("typidentnat").Value <> bloc1cps.Fields(1) Or _
                snappass.Fields("prenomps").Value <> bloc1cps.Fields(6) Or snappass.Fields("typcarteps").Value <> bloc1cps.Fields(0) Or _
                snappass.Fields("cleidentnat").Value <> bloc1cps.Fields(3) Or videsinull(snappass.Fields("modeexercice")) <> situcps(situ).Fields(1) Or _
                snappass.Fields("numerosituation").Value <> Asc(situcps(situ).Fields(0)) Or snappass.Fields("cleidentfac").Value <> situcps(situ).Fields(9) Or _
                videsinull(snappass.Fields("noidentremplace")) <> situcps(situ).Fields(10) Or videsinull(snappass.Fields("cleidentremplace")) <> situcps(situ).Fields(11) Or videsinull(snappass.Fields("codconventionnel")) <> situcps(situ).Fields(12) Or _
                snappass.Fields("specialite").Value <> situcps(situ).Fields(13) Or snappass.Fields("zonetarifaire").Value <> situcps(situ).Fields(14) Or snappass.Fields("zoneik").Value <> situcps(situ).Fields(15) Or _
                videsinull(snappass.Fields("agrement1")) <> situcps(situ).Fields(16) Or videsinull(snappass.Fields("agrement2")) <> situcps(situ).Fields(17) Or videsinull(snappass.Fields("agrement3")) <> situcps(situ).Fields(18) Or _
                    videsinull(snappass.Fields("habfse")) <> situcps(situ).Fields(19) Or videsinull(snappass.Fields("hablot")) <> situcps(situ).Fields(20) Then
                modif = True
            End If
            ' Second group: structure identifiers, company name and activity sector. A difference
            ' in either group sets modif.
            If videsinull(snappass.Fields("statutexercice")) <> situcps(situ).Fields(2) Or videsinull(snappass.Fields("typidentstruc")) <> situcps(situ).Fields(4) _
               Or videsinull(snappass.Fields("noidentstruc")) <> situcps(situ).Fields(5) Or videsinull(snappass.Fields("cleidentstruc")) <> situcps(situ).Fields(6) _
               Or videsinull(snappass.Fields("raisonsocstruc")) <> situcps(situ).Fields(7) _
               Or videsinull(snappass.Fields("secteuractivite")) <> situcps(situ).Fields(3) Then
                modif = True
            End If
            If modif Then
                ' Runs only on a Win32NT platform whose version starts with "5". It gets the
                ' stored noidentnat before the Edit below overwrites it, together with the new
                ' national identifier and its type.
                If UCase(My.Computer.Info.OSPlatform) = "WIN32NT" And Mid(My.Computer.Info.OSVersion, 1, 1) = "5" Then
                    majspecialrss(snappass.Fields("noidentnat"), bloc1cps.Fields(2), bloc1cps.Fields(1))
                End If
                ' In moderemplacement the update happens without the message.
                If Not moderemplacement Then
                    MsgBox("Certaines caractéristiques de votre carte CPS ont changé ou de nouvelles données sont prises en compte. Mise à jour des données")
                End If
                ' Rewrites every card-derived column except nomps and noidentfac, which are the
                ' lookup keys and already match.
                snappass.Edit()
                snappass.Fields("noidentnat").Value = bloc1cps.Fields(2)
                snappass.Fields("typidentnat").Value = bloc1cps.Fields(1)
                snappass.Fields("prenomps").Value = bloc1cps.Fields(6)
                snappass.Fields("typcarteps").Value = bloc1cps.Fields(0)
                snappass.Fields("cleidentnat").Value = bloc1cps.Fields(3)
                snappass.Fields("modeexercice").Value = situcps(situ).Fields(1)
                snappass.Fields("numerosituation").Value = Asc(situcps(situ).Fields(0))
                snappass.Fields("secteuractivite").Value = situcps(situ).Fields(3)
                snappass.Fields("cleidentfac").Value = situcps(situ).Fields(9)
                snappass.Fields("noidentremplace").Value = situcps(situ).Fields(10)
                snappass.Fields("cleidentremplace").Value = situcps(situ).Fields(11)
                snappass.Fields("codconventionnel").Value = situcps(situ).Fields(12)
                snappass.Fields("specialite").Value = situcps(situ).Fields(13)
                snappass.Fields("zonetarifaire").Value = situcps(situ).Fields(14)
                snappass.Fields("zoneik").Value = situcps(situ).Fields(15)
                snappass.Fields("agrement1").Value = situcps(situ).Fields(16)
                snappass.Fields("agrement2").Value = situcps(situ).Fields(17)
                snappass.Fields("agrement3").Value = situcps(situ).Fields(18)
                snappass.Fields("habfse").Value = situcps(situ).Fields(19)
                snappass.Fields("hablot").Value = situcps(situ).Fields(20)
                snappass.Fields("numerosituation").Value = Asc(situcps(situ).Fields(0))
                snappass.Fields("statutexercice").Value = situcps(situ).Fields(2)
                snappass.Fields("typidentstruc").Value = situcps(situ).Fields(4)
                snappass.Fields("noidentstruc").Value = situcps(situ).Fields(5)
                snappass.Fields("cleidentstruc").Value = situcps(situ).Fields(6)
                snappass.Fields("raisonsocstruc").Value = situcps(situ).Fields(7)
                snappass.Update()
            End If
            identtableprat = snappass.Fields("IdPS").Value


            ' Loads per-practitioner settings into globals; text columns fall back to "" and
            ' agoptccam to 0 when Null.
            varag2035b = videsinull(snappass.Fields("chelien"))
            varag2035c = videsinull(snappass.Fields("cherecettes"))
            varag2035n = videsinull(snappass.Fields("chenoemie"))
            ag_comptee2035 = videsinull(snappass.Fields("cpterecettese"))
            ag_tiers2035 = videsinull(snappass.Fields("cptetiersamo"))
            ag_mut2035 = videsinull(snappass.Fields("cptetiersmut"))
            ag_prf2035 = videsinull(snappass.Fields("prefixe"))
            ag_optccam2035 = zerosinull(snappass.Fields("agoptccam"))

            medecinavecdepassementpourCMU = snappass.Fields("depcmu").Value
            medecinreferent = snappass.Fields("referent").Value

            'recuperation des infos du controleur ameli si retraite
            If typps = "R" Then
                ' If any of the three retirement-related fields is Null, the dialog is shown and
                ' the answers saved; otherwise they are loaded. The Null test comes first, so the
                ' zero-date comparisons below never see Null.
                If IsDBNull(snappass.Fields("optioncoordination").Value) Or IsDBNull(snappass.Fields("datepreminstall").Value) _
                   Or IsDBNull(snappass.Fields("dateinstallsm").Value) Then
                    interface_librairie.affiche_options_nouveau_praticien()
                    snappass.Edit()
                    maj_praticien_base(snappass)
                    snappass.Update()
                Else
                    optioncoordination.Value = snappass.Fields("optioncoordination").Value
                    If snappass.Fields("datepreminstall").Value = Date.FromOADate(0) Then
                        datepreminstall.Value = ""
                    Else
                        datepreminstall.Value = snappass.Fields("datepreminstall").Value
                    End If
                    If snappass.Fields("dateinstallsm").Value = Date.FromOADate(0) Then
                        dateinstallsm.Value = ""
                    Else
                        dateinstallsm.Value = snappass.Fields("dateinstallsm").Value
                    End If

                End If
            End If

        End If
        ' snappass is closed and cleared here, unlike after recherche_ps_manuel, which leaves it
        ' open.
        snappass.Close()
        snappass = Nothing
    End Sub

    ''' <summary>
    ''' Makes sure an executants row exists for the second card's situation situ, looked up by
    ''' identfac from field 8. An existing row is never changed. New values are zero-padded through
    ''' Val and Format: "1234567" becomes "01234567", and a specialty "5" becomes "05".
    ''' </summary>
    Sub enregcps2(ByVal situ As Integer)
        nomcps2 = bloc1cps2.Fields(5)
        sqlstr = "select * from executants where identfac='" & Trim(Replace(situcps2(situ).Fields(8), "'", "''") + "'")
        Dim rsvideexec As Recordset
        rsvideexec = bdd.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenDynaset)
        If rsvideexec.EOF And rsvideexec.BOF Then
            rsvideexec.AddNew()
            rsvideexec.Fields("nomexecutant").Value = bloc1cps2.Fields(5)
            rsvideexec.Fields("identfac").Value = VB6.Format(Val(situcps2(situ).Fields(8)), "00000000")
            rsvideexec.Fields("cleidentfac").Value = VB6.Format(Val(situcps2(situ).Fields(9)), "0")
            rsvideexec.Fields("specialite").Value = VB6.Format(Val(situcps2(situ).Fields(13)), "00")
            rsvideexec.Fields("zonetarif").Value = VB6.Format(Val(situcps2(situ).Fields(14)), "00")
            rsvideexec.Fields("modeexercice").Value = situcps2(situ).Fields(1)
            rsvideexec.Fields("codeconvention").Value = VB6.Format(Val(situcps2(situ).Fields(12)), "0")
            rsvideexec.Update()
        End If
        rsvideexec.Close()
        rsvideexec = Nothing

    End Sub

    ''' <summary>
    ''' Builds a LIKE pattern in which e and c match their accented forms. For example, "Cecile"
    ''' becomes "[cç][eéèêë][cç]il[eéèêë]". An input that already contains "[" is returned
    ''' unchanged, so a pattern is never expanded twice. String.Replace is case-sensitive, hence the
    ''' separate upper-case calls.
    ''' </summary>
    Function trtaccentforlike(ByVal entree As String) As String
        If InStr(1, entree, "[") <> 0 Then
            trtaccentforlike = entree
        Else
            trtaccentforlike = entree. _
            Replace("e", "[eéèêë]").Replace("E", "[eéèêë]").Replace("c", "[cç]").Replace("C", "[cç]")
        End If
    End Function

    ''' <summary>
    ''' Closes the program's own bases that are open, before the library is closed.
    ''' </summary>
    Public Sub fermerBasesTransCAM()
        ' The six references are gathered into an array so each base that is set gets closed;
        ' Nothing entries are skipped.
        For Each base As Database In New Database() {base_patient, base_medic, base_tnbio, bdd, base_envoi, base_brouillon}
            If base IsNot Nothing Then base.Close()
        Next
    End Sub
End Module
