Option Compare Text
Option Explicit On

Imports DAO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module accesbd32
    Public basepatient As String
    Public basefactu As String
    Public baseenvoi As String
    Public basemedic As String
    Public basetnb As String
    Public basebrouillon As String
    Public base_patient As Database
    Public base_medic As Database
    Public base_tnbio As Database
    Public bdd As Database
    Public base_envoi As Database
    Public base_brouillon As Database
    Public dyna_patient As Recordset
    Public snap_patient As Recordset
    Public snap_orgadest As Recordset
    Public snap_jc As Recordset
    Public noidpat As Int32
    Public snappass As Recordset
    Public dynaapp As Recordset

    Public Sub open_base_patient()
        Try
            base_patient = DAODBEngine_definst.OpenDatabase(basepatient)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    ''' <summary>
    ''' Converts a flag to VB's Boolean integer convention: exactly 1 gives -1 (the value of True),
    ''' and anything else, including 0 or 2, gives 0.
    ''' </summary>
    Public Function truesiun(ByRef valeur As Object) As Short
        If valeur = 1 Then
            truesiun = -1
        Else
            truesiun = 0
        End If
    End Function
    ''' <summary>
    ''' Rebuilds the text character by character and drops every Chr(0), so padding such as "AB"
    ''' followed by two null characters comes back as "AB"; an empty value gives "".
    ''' </summary>
    Public Function videsichrz(ByRef Champ As Object) As String
        Dim chaine As String
        Dim longueur As Integer
        Dim i As Integer

        chaine = ""
        longueur = Len(Champ)
        For i = 1 To longueur
            If Mid$(Champ, i, 1) <> Chr(0) Then
                chaine = chaine & Mid$(Champ, i, 1)
            End If
        Next

        videsichrz = chaine
    End Function
    ''' <summary>
    ''' Reads a DAO field's Value and returns "" when it holds DBNull, so callers can compare or
    ''' concatenate without null checks.
    ''' </summary>
    Public Function videsinull(ByVal champbdd) As String
        If IsDBNull(champbdd.value) Then
            videsinull = ""
        Else
            videsinull = champbdd.value
        End If
    End Function
    ''' <summary>
    ''' Splits a yyyymmdd string by position: "AAAAMMJJ" becomes "JJ/MM/AAAA". Blank input, or eight
    ''' or twelve zeros, gives DBNull.Value. Any characters after the eighth are ignored.
    ''' </summary>
    Public Function DateSSV2Date(ByRef d As String)
        ''Renvoyer une chaine date au format (dd/mm/yyyy) a partir une date du format SS V2 : (yyyymmdd)
        Dim tabData() As String
        If (Len(Trim(d)) = 0) Then
            DateSSV2Date = DBNull.Value
        ElseIf (Trim(d) = "00000000") Or (Trim(d) = "000000000000") Then
            DateSSV2Date = DBNull.Value
        Else
            tabData = New String() {Mid(d, 7, 2), "/", Mid(d, 5, 2), "/", Mid(d, 1, 4)}
            DateSSV2Date = String.Concat(tabData)
        End If
    End Function
    ''' <summary>
    ''' Inverse of videsinull for writing: an empty string becomes DBNull.Value, so the column is
    ''' stored as Null rather than as an empty text.
    ''' </summary>
    Public Function nullsivide(ByVal champbdd As String)
        If Len(champbdd) = 0 Then
            nullsivide = DBNull.Value
        Else
            nullsivide = champbdd
        End If
    End Function

    ''' <summary>
    ''' Returns 0 when the field holds DBNull or a non-numeric value. Otherwise the value is
    ''' converted to Int32.
    ''' </summary>
    Public Function zerosinull(ByVal champbdd) As Int32
        If IsDBNull(champbdd.value) Or Not IsNumeric(champbdd.value) Then
            zerosinull = 0
        Else
            zerosinull = champbdd.value
        End If
    End Function
    ''' <summary>
    ''' Numeric field values are converted to Double directly, and DBNull gives 0.
    ''' </summary>
    Public Function zerorsinull(ByVal champbdd) As Double
        If IsDBNull(champbdd.value) Then
            zerorsinull = 0
        ElseIf IsNumeric(champbdd.value) Then
            zerorsinull = champbdd.value
        ElseIf TypeOf (champbdd.value) Is String Then
            ' A string is tried again with commas turned into dots. If it still isn't numeric, no
            ' branch assigns a result and the function returns its default of 0.
            If IsNumeric(Replace(champbdd, ",", ".")) Then
                zerorsinull = Replace(champbdd, ",", ".")
            End If
        Else
            zerorsinull = champbdd.value
        End If
    End Function
    ''' <summary>
    ''' Only the exact empty string maps to 0. Any other text is converted to Double and must be
    ''' numeric.
    ''' </summary>
    Public Function zerorsivide(ByVal champbdd) As Double
        If champbdd = "" Then
            zerorsivide = 0
        Else
            zerorsivide = champbdd
        End If
    End Function
    ''' <summary>
    ''' Accepts either a plain Boolean or a DAO field. True gives 1 and False gives 0, and a field
    ''' holding DBNull also gives 0. This is the reverse of truesiun.
    ''' </summary>
    Public Function unsitrue(ByRef champbdd) As Short
        If TypeOf (champbdd) Is Boolean Then
            If champbdd Then
                unsitrue = 1
            Else
                unsitrue = 0
            End If
        Else
            If IsDBNull(champbdd.value) Then
                unsitrue = 0
            Else
                If champbdd.value Then
                    unsitrue = 1
                Else
                    unsitrue = 0
                End If
            End If
        End If
    End Function
    Public Sub open_base_brouillon()
        Try
            base_brouillon = DAODBEngine_definst.OpenDatabase(basebrouillon)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    Public Sub open_base_envoi()
        Try
            base_envoi = DAODBEngine_definst.OpenDatabase(baseenvoi)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub


    Public Sub open_bddration()
        Try
            bdd = DAODBEngine_definst.OpenDatabase(basefactu)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Closes and releases any previous patient recordset before opening the new query, so
    ''' dyna_patient never points at more than one open recordset.
    ''' </summary>
    Public Sub db_dyna_patient(ByRef dbsqlstr As String)
        If Not dyna_patient Is Nothing Then
            dyna_patient.Close()
            dyna_patient = Nothing
        End If

        dyna_patient = base_patient.OpenRecordset(dbsqlstr)
    End Sub


    ''' <summary>
    ''' Adds a patient row to dyna_patient, which db_dyna_patient must already have opened. The new
    ''' identifier is one more than the current maximum: with a maximum of 41 the new row gets 42.
    ''' </summary>
    Public Sub db_dyna_add_patient(ByVal indpati As Int32)
        ''' detection du pointeur pour la creation d'un patient
        sqlstr = "select max (identifiant) as [maxid] from patient"
        snap_patient = base_patient.OpenRecordset(sqlstr, RecordsetTypeEnum.dbOpenSnapshot)
        ' MAX over an empty table returns Null, so the first patient ever created gets identifier
        ' 1.
        If IsDBNull(snap_patient.Fields("maxid").Value) Then
            noidpat = 1
        Else
            snap_patient.MoveFirst()
            noidpat = snap_patient.Fields("maxid").Value + 1

        End If
        ' The computed identifier is published in identpatient as well as noidpat for the rest of
        ' the program.
        identpatient = noidpat
        snap_patient.Close()
        snap_patient = Nothing
        dyna_patient.AddNew()
        dyna_patient.Fields("identifiant").Value = noidpat
        ' Each of the fc* columns receives the same constant before mise_a_jour_champs_patient
        ' fills in the patient data.
        dyna_patient.Fields("fcdnaiss").Value = &H80000008
        dyna_patient.Fields("fcnom").Value = &H80000008
        dyna_patient.Fields("fcprenom").Value = &H80000008
        dyna_patient.Fields("fclnaiss").Value = &H80000008
        dyna_patient.Fields("fctel").Value = &H80000008
        dyna_patient.Fields("fctelp").Value = &H80000008
        dyna_patient.Fields("fcville").Value = &H80000008
        dyna_patient.Fields("fccp").Value = &H80000008
        dyna_patient.Fields("fcsecu").Value = &H80000008
        mise_a_jour_champs_patient(indpati)
        ' The creation date is stored as a dd/MM/yyyy formatted string, not as a Date value.
        dyna_patient.Fields("datecre").Value = Now.ToString("dd/MM/yyyy")
        dyna_patient.Update(1)
        ' Repositions on the first row after saving, so later calls start from a known current
        ' record.
        dyna_patient.MoveFirst()

    End Sub
    ''' <summary>
    ''' Finds a practitioner by name and password and returns its IdPS, or -1 when nothing matches.
    ''' An empty password matches only rows whose password is Null or empty. Both values are passed
    ''' as query parameters after trimming.
    ''' </summary>
    Public Function recherche_ps_manuel(ByRef mnom, ByRef mpassword) As Integer
        Dim qdps As QueryDef
        If mpassword = "" Then
            sqlstr = "PARAMETERS pnom Text ( 255 ); select * from praticien where nomps=[pnom] and (password is null or password = '')"
            qdps = bdd.CreateQueryDef("", sqlstr)
        Else
            sqlstr = "PARAMETERS pnom Text ( 255 ), ppass Text ( 255 ); select * from praticien where nomps=[pnom] and password=[ppass]"
            qdps = bdd.CreateQueryDef("", sqlstr)
            qdps.Parameters("ppass").Value = Trim(mpassword)
        End If
        qdps.Parameters("pnom").Value = Trim(mnom)

        snappass = qdps.OpenRecordset(RecordsetTypeEnum.dbOpenSnapshot)
        If snappass.EOF And snappass.BOF Then
            recherche_ps_manuel = -1
        Else
            ' Walks the matching rows and returns the first IdPS whose "<noidentfac>desactivee"
            ' key in the INI section "general" is not 1. For example, if row one is deactivated
            ' and row two is not, row two's IdPS is returned.
            Do
                recherche_ps_manuel = snappass.Fields("IdPS").Value
                If GetPrivateProfileint("general", videsinull(snappass.Fields("noidentfac")) & "desactivee", 0, tcecini) <> 1 Then
                    Exit Function
                End If
                snappass.MoveNext()
            Loop Until snappass.EOF Or snappass.BOF
            ' Reached only when every matching row is deactivated. It still returns the first
            ' row's IdPS, but warns the user first.
            snappass.MoveFirst()
            recherche_ps_manuel = snappass.Fields("IdPS").Value
            If GetPrivateProfileint("general", videsinull(snappass.Fields("noidentfac")) & "desactivee", 0, tcecini) = 1 Then
                MsgBox("Attention cette situation est désactivée" & vbCrLf & "Vous ne devriez pas facturer !!")
            End If
        End If

    End Function
    ''' <summary>
    ''' Edits whichever record is current after MoveFirst, so the caller's query in db_dyna_patient
    ''' must put the intended patient first.
    ''' </summary>
    Public Sub db_dyna_upd_patient(ByRef indpati)
        dyna_patient.MoveFirst()
        dyna_patient.Edit()
        mise_a_jour_champs_patient(indpati)
        dyna_patient.Update(1)

    End Sub


    ''' <summary>
    ''' Opens the SQL text as a read-only snapshot on bdd and returns it through the ByRef snapsnap
    ''' argument.
    ''' </summary>
    Public Sub createsnap(ByRef clesnap As String, ByRef snapsnap As Recordset, ByRef basesnap As Database)
        snapsnap = bdd.OpenRecordset(clesnap, RecordsetTypeEnum.dbOpenSnapshot)
    End Sub
    ''' <summary>
    ''' Synchronises the praticien table with the card data in vbcartecps for situation situ. The
    ''' row is looked up by card name and billing identifier. If no row is found, one is created
    ''' after asking for a password. If a row is found, it is updated when any card value differs,
    ''' and then loaded into the shared mag2035 settings and flags.
    ''' </summary>
    Public Sub enregcps(ByRef situ As Integer)

        sqlstr = "PARAMETERS pnom Text ( 255 ), pfac Text ( 255 ); select * from praticien where nomps=[pnom] and noidentfac=[pfac]"
        Dim qdps As QueryDef = bdd.CreateQueryDef("", sqlstr)
        qdps.Parameters("pnom").Value = Trim(vbcartecps.bloc1cps.Fields(5))
        qdps.Parameters("pfac").Value = Trim(situcps(situ).Fields(8))
        snappass = qdps.OpenRecordset(RecordsetTypeEnum.dbOpenDynaset)

        If snappass.EOF And snappass.BOF Then
            ' Creation of new practitioners can be blocked by the INI option empechernouvellecps
            ' or by modecentredesante. When either applies, the program frees its resources and
            ' ends immediately.
            If GetPrivateProfileint("options", "empechernouvellecps", 0, tcecini) = 1 Or modecentredesante Then
                MsgBox("Cette CPS ou cette situation n'est pas autorisée : " & vbCrLf & "Transcam va être arreté...")
                LibererResourcesAvantFermeture()
                End
            End If
            ' The two values start out different so the loop always runs at least once. It repeats
            ' until both entries are identical.
            Dim pass As String = ""
            Dim passconfirm As String = "X"
            Do While pass <> passconfirm
                pass = InputBox("Entrez votre mot de passe pour les futures utilisations")
                passconfirm = InputBox("Réentrez votre mot de passe pour confirmation")
            Loop


            ' The new row is added and saved inside a DBEngine transaction, which is committed
            ' only after Update.
            DAODBEngine_definst.BeginTrans()
            snappass.AddNew()

            ' IdPS is read between AddNew and Update, so it holds the value the engine gives the
            ' pending new row.
            identtableprat = snappass.Fields("IdPS").Value
            snappass.Fields("Password").Value = pass
            snappass.Fields("nomps").Value = vbcartecps.bloc1cps.Fields(5)
            snappass.Fields("codecivilite").Value = vbcartecps.bloc1cps.Fields(4)


            snappass.Fields("noidentnat").Value = vbcartecps.bloc1cps.Fields(2)
            snappass.Fields("typidentnat").Value = vbcartecps.bloc1cps.Fields(1)
            snappass.Fields("prenomps").Value = vbcartecps.bloc1cps.Fields(6)
            snappass.Fields("typcarteps").Value = vbcartecps.bloc1cps.Fields(0)
            snappass.Fields("cleidentnat").Value = vbcartecps.bloc1cps.Fields(3)
            snappass.Fields("modeexercice").Value = vbcartecps.situcps(situ).Fields(1)
            snappass.Fields("secteuractivite").Value = vbcartecps.situcps(situ).Fields(3)
            ' The situation number is stored as the character code of its first character: a
            ' situation character "1" is stored as 49.
            snappass.Fields("numerosituation").Value = Asc(vbcartecps.situcps(situ).Fields(0))
            snappass.Fields("statutexercice").Value = vbcartecps.situcps(situ).Fields(2)
            snappass.Fields("typidentstruc").Value = vbcartecps.situcps(situ).Fields(4)
            snappass.Fields("noidentstruc").Value = vbcartecps.situcps(situ).Fields(5)
            snappass.Fields("cleidentstruc").Value = vbcartecps.situcps(situ).Fields(6)
            snappass.Fields("raisonsocstruc").Value = vbcartecps.situcps(situ).Fields(7)
            snappass.Fields("typidentfacps").Value = 0
            snappass.Fields("noidentfac").Value = vbcartecps.situcps(situ).Fields(8)
            snappass.Fields("cleidentfac").Value = vbcartecps.situcps(situ).Fields(9)
            snappass.Fields("noidentremplace").Value = vbcartecps.situcps(situ).Fields(10)
            snappass.Fields("cleidentremplace").Value = vbcartecps.situcps(situ).Fields(11)
            snappass.Fields("codconventionnel").Value = vbcartecps.situcps(situ).Fields(12)
            snappass.Fields("specialite").Value = vbcartecps.situcps(situ).Fields(13)
            snappass.Fields("zonetarifaire").Value = vbcartecps.situcps(situ).Fields(14)
            snappass.Fields("zoneik").Value = vbcartecps.situcps(situ).Fields(15)
            snappass.Fields("agrement1").Value = vbcartecps.situcps(situ).Fields(16)
            snappass.Fields("agrement2").Value = vbcartecps.situcps(situ).Fields(17)
            snappass.Fields("agrement3").Value = vbcartecps.situcps(situ).Fields(18)
            snappass.Fields("habfse").Value = vbcartecps.situcps(situ).Fields(19)
            snappass.Fields("hablot").Value = vbcartecps.situcps(situ).Fields(20)

            snappass.Update(1)
            DAODBEngine_definst.CommitTrans()
            snappass.MoveFirst()
            ' For practitioners of type "R", the Formoptps1 dialog collects the coordination
            ' option and two installation dates, and the dialog's results are written back into
            ' the new row.
            If typps = "R" Then
                My.Forms.Formoptps1.ShowDialog()
                My.Forms.Formoptps1 = Nothing
                snappass.Edit()
                snappass.Fields("depcmu").value = False
                snappass.Fields("optioncoordination").value = Trim(optioncoordination.value)
                Dim champint = datepreminstall
                Dim peutetre = videsichrz(champint.Value)
                ' A blank date, after null characters are removed, is stored as the OLE-automation
                ' zero date. That value serves as the "not set" marker, and the read branches turn
                ' it back into an empty string.
                If Trim(peutetre) = "" Then
                    snappass.Fields("datepreminstall").Value = DateTime.FromOADate(0)
                    vbcartecps.datepreminstall.Value = DateTime.FromOADate(0)
                Else
                    snappass.Fields("datepreminstall").Value = CDate(vbcartecps.datepreminstall.Value)
                End If

                champint = dateinstallsm
                peutetre = videsichrz(champint.Value)
                If Trim(peutetre) = "" Then
                    snappass.Fields("dateinstallsm").Value = DateTime.FromOADate(0)
                    vbcartecps.dateinstallsm.Value = DateTime.FromOADate(0)
                Else
                    snappass.Fields("dateinstallsm").Value = CDate(vbcartecps.dateinstallsm.Value)
                End If

                snappass.Update(1)
            Else
                ' For other types, the row's stored options are copied into the shared
                ' optioncoordination and date holders. Null or zero dates become "".
                optioncoordination.value = videsinull(snappass.Fields("optioncoordination"))
                If IsDBNull(snappass.Fields("datepreminstall").value) Then
                    datepreminstall.value = ""
                ElseIf snappass.Fields("datepreminstall").value = DateTime.FromOADate(0) Then
                    datepreminstall.Value = ""
                Else
                    datepreminstall.Value = snappass.Fields("datepreminstall").value
                End If

                If IsDBNull(snappass.Fields("dateinstallsm").value) Then
                    dateinstallsm.value = ""
                ElseIf snappass.Fields("dateinstallsm").value = DateTime.FromOADate(0) Then
                    dateinstallsm.Value = ""
                Else
                    dateinstallsm.Value = snappass.Fields("dateinstallsm").value
                End If

            End If
        Else
            ' Changes are checked in two groups, the identity and billing fields first and then
            ' the structure fields. A difference in either group triggers one combined update.
            Dim changedassitpro As Boolean = False
            If snappass.Fields("noidentnat").Value <> vbcartecps.bloc1cps.Fields(2) _
                Or snappass.Fields("typidentnat").Value <> vbcartecps.bloc1cps.Fields(1) _
                Or snappass.Fields("prenomps").Value <> vbcartecps.bloc1cps.Fields(6) _
                Or snappass.Fields("typcarteps").Value <> vbcartecps.bloc1cps.Fields(0) _
                Or snappass.Fields("cleidentnat").Value <> vbcartecps.bloc1cps.Fields(3) _
                Or videsinull(snappass.Fields("modeexercice")) <> vbcartecps.situcps(situ).Fields(1) _
                Or snappass.Fields("numerosituation").Value <> Asc(vbcartecps.situcps(situ).Fields(0)) _
                Or snappass.Fields("cleidentfac").Value <> vbcartecps.situcps(situ).Fields(9) _
                Or videsinull(snappass.Fields("noidentremplace")) <> vbcartecps.situcps(situ).Fields(10) _
                Or videsinull(snappass.Fields("cleidentremplace")) <> vbcartecps.situcps(situ).Fields(11) _
                Or videsinull(snappass.Fields("codconventionnel")) <> vbcartecps.situcps(situ).Fields(12) _
                Or snappass.Fields("specialite").Value <> vbcartecps.situcps(situ).Fields(13) _
                Or snappass.Fields("zonetarifaire").Value <> vbcartecps.situcps(situ).Fields(14) _
                Or snappass.Fields("zoneik").Value <> vbcartecps.situcps(situ).Fields(15) _
                Or videsinull(snappass.Fields("agrement1")) <> vbcartecps.situcps(situ).Fields(16) _
                Or videsinull(snappass.Fields("agrement2")) <> vbcartecps.situcps(situ).Fields(17) _
                Or videsinull(snappass.Fields("agrement3")) <> vbcartecps.situcps(situ).Fields(18) _
                Or videsinull(snappass.Fields("habfse")) <> vbcartecps.situcps(situ).Fields(19) _
                Or videsinull(snappass.Fields("hablot")) <> vbcartecps.situcps(situ).Fields(20) _
                Then changedassitpro = True

            If videsinull(snappass.Fields("statutexercice")) <> vbcartecps.situcps(situ).Fields(2) _
                Or videsinull(snappass.Fields("typidentstruc")) <> vbcartecps.situcps(situ).Fields(4) _
                Or videsinull(snappass.Fields("noidentstruc")) <> vbcartecps.situcps(situ).Fields(5) _
                Or videsinull(snappass.Fields("cleidentstruc")) <> vbcartecps.situcps(situ).Fields(6) _
                Or videsinull(snappass.Fields("raisonsocstruc")) <> vbcartecps.situcps(situ).Fields(7) _
                Or videsinull(snappass.Fields("secteuractivite")) <> vbcartecps.situcps(situ).Fields(3) Then changedassitpro = True

            If changedassitpro Then
                ' majspecialrss is called only on the WIN32NT platform when the OS version string
                ' starts with "5", and it receives both the old and the new national identifier.
                If UCase(My.Computer.Info.OSPlatform) = "WIN32NT" And Mid(My.Computer.Info.OSVersion, 1, 1) = "5" Then majspecialrss(snappass.Fields("noidentnat"), vbcartecps.bloc1cps.Fields(2), vbcartecps.bloc1cps.Fields(1))
                ' The notice is shown only outside moderemplacement, but the update runs in both
                ' cases.
                If Not moderemplacement Then
                    MsgBox("Certaines caractéristiques de votre carte CPS ont changé ou de nouvelles données sont prises en compte. Mise à jour des données")
                End If

                snappass.Edit()

                snappass.Fields("noidentnat").Value = vbcartecps.bloc1cps.Fields(2)
                snappass.Fields("typidentnat").Value = vbcartecps.bloc1cps.Fields(1)
                snappass.Fields("prenomps").Value = vbcartecps.bloc1cps.Fields(6)
                snappass.Fields("typcarteps").Value = vbcartecps.bloc1cps.Fields(0)
                snappass.Fields("cleidentnat").Value = vbcartecps.bloc1cps.Fields(3)


                snappass.Fields("modeexercice").Value = vbcartecps.situcps(situ).Fields(1)
                snappass.Fields("numerosituation").Value = Asc(vbcartecps.situcps(situ).Fields(0))
                snappass.Fields("secteuractivite").Value = vbcartecps.situcps(situ).Fields(3)
                snappass.Fields("cleidentfac").Value = vbcartecps.situcps(situ).Fields(9)
                snappass.Fields("noidentremplace").Value = vbcartecps.situcps(situ).Fields(10)
                snappass.Fields("cleidentremplace").Value = vbcartecps.situcps(situ).Fields(11)
                snappass.Fields("codconventionnel").Value = vbcartecps.situcps(situ).Fields(12)
                snappass.Fields("specialite").Value = vbcartecps.situcps(situ).Fields(13)
                snappass.Fields("zonetarifaire").Value = vbcartecps.situcps(situ).Fields(14)
                snappass.Fields("zoneik").Value = vbcartecps.situcps(situ).Fields(15)
                snappass.Fields("agrement1").Value = vbcartecps.situcps(situ).Fields(16)
                snappass.Fields("agrement2").Value = vbcartecps.situcps(situ).Fields(17)
                snappass.Fields("agrement3").Value = vbcartecps.situcps(situ).Fields(18)
                snappass.Fields("habfse").Value = vbcartecps.situcps(situ).Fields(19)
                snappass.Fields("hablot").Value = vbcartecps.situcps(situ).Fields(20)


                snappass.Fields("numerosituation").Value = Asc(vbcartecps.situcps(situ).Fields(0))
                snappass.Fields("statutexercice").Value = vbcartecps.situcps(situ).Fields(2)
                snappass.Fields("typidentstruc").Value = vbcartecps.situcps(situ).Fields(4)
                snappass.Fields("noidentstruc").Value = vbcartecps.situcps(situ).Fields(5)
                snappass.Fields("cleidentstruc").Value = vbcartecps.situcps(situ).Fields(6)
                snappass.Fields("raisonsocstruc").Value = vbcartecps.situcps(situ).Fields(7)


                snappass.Update(1)
            End If
            ' In this branch, whether or not an update ran, the practitioner's id, accounting
            ' settings, CMU and referent flags are loaded into shared variables for the rest of
            ' the program.
            identtableprat = snappass.Fields("IdPS").Value
            mag2035.varag2035b = videsinull(snappass.Fields("chelien"))
            mag2035.varag2035c = videsinull(snappass.Fields("cherecettes"))
            mag2035.varag2035n = videsinull(snappass.Fields("chenoemie"))
            mag2035.ag_comptee2035 = videsinull(snappass.Fields("cpterecettese"))
            mag2035.ag_tiers2035 = videsinull(snappass.Fields("cptetiersamo"))
            mag2035.ag_mut2035 = videsinull(snappass.Fields("cptetiersmut"))
            mag2035.ag_prf2035 = videsinull(snappass.Fields("prefixe"))
            ' agoptccam goes through zerosinull, so a Null or non-numeric value gives option 0.
            mag2035.ag_optccam2035 = zerosinull(snappass.Fields("agoptccam"))
            medecinavecdepassementpourCMU = snappass.Fields("depcmu").value
            medecinreferent = snappass.Fields("referent").value
            chargercombobanques()

            If typps = "R" Then
                ' The dialog is shown again only when one of the three type-"R" settings is still
                ' Null, for example on a row created before those columns were filled.
                If IsDBNull(snappass.Fields("optioncoordination").value) Or IsDBNull(snappass.Fields("datepreminstall").value) Or IsDBNull(snappass.Fields("dateinstallsm").value) Then
                    My.Forms.Formoptps1.ShowDialog()
                    My.Forms.Formoptps1 = Nothing
                    snappass.Edit()
                    snappass.Fields("optioncoordination").value = Trim(optioncoordination.value)

                    Dim champint = datepreminstall
                    Dim peutetre = videsichrz(champint.Value)
                    If Trim(peutetre) = "" Then
                        snappass.Fields("datepreminstall").Value = DateTime.FromOADate(0)
                        datepreminstall.Value = DateTime.FromOADate(0)
                    Else
                        snappass.Fields("datepreminstall").Value = CDate(datepreminstall.Value)
                    End If

                    champint = dateinstallsm
                    peutetre = videsichrz(champint.Value)
                    If Trim(peutetre) = "" Then
                        snappass.Fields("dateinstallsm").Value = DateTime.FromOADate(0)
                        dateinstallsm.Value = DateTime.FromOADate(0)
                    Else
                        snappass.Fields("dateinstallsm").Value = CDate(dateinstallsm.Value)
                    End If
                    snappass.Update(1)
                Else
                    optioncoordination.value = snappass.Fields("optioncoordination").value
                    ' This read assumes both dates are non-Null, which the test above guarantees
                    ' for this branch. The zero date means "not set" and is shown as "".
                    If snappass.Fields("datepreminstall").value = DateTime.FromOADate(0) Then
                        datepreminstall.Value = ""
                    Else
                        datepreminstall.Value = snappass.Fields("datepreminstall").value
                    End If

                    If snappass.Fields("dateinstallsm").value = DateTime.FromOADate(0) Then
                        dateinstallsm.Value = ""
                    Else
                        dateinstallsm.Value = snappass.Fields("dateinstallsm").value
                    End If
                End If
            Else

            End If
        End If


        ' snappass is shared with recherche_ps_manuel. It is closed and cleared here for both the
        ' create and the update paths.
        snappass.Close()
        snappass = Nothing

    End Sub
    ''' <summary>
    ''' Makes sure the executants table has a row for the billing identifier of situation situ on
    ''' the second card, and inserts one when it is missing. An existing row is left untouched.
    ''' </summary>
    Public Sub enregcps2(ByVal situ As Integer)
        sqlstr = "PARAMETERS pfac Text ( 255 ); select * from executants where identfac=[pfac]"
        Dim qdexec As QueryDef = bdd.CreateQueryDef("", sqlstr)
        qdexec.Parameters("pfac").Value = Trim(situcps2(situ).Fields(8))
        Dim snapexec As Recordset
        snapexec = qdexec.OpenRecordset(RecordsetTypeEnum.dbOpenDynaset)
        If snapexec.EOF And snapexec.BOF Then
            snapexec.AddNew()

            snapexec.Fields("nomexecutant").Value = vbcartecps.bloc1cps2.Fields(5)
            ' Numeric card fields are normalised with fixed zero padding before storage: a billing
            ' identifier "123" becomes "00000123", and a specialty "5" becomes "05".
            snapexec.Fields("identfac").Value = VB6.Format(Val(situcps2(situ).Fields(8)), "00000000")
            snapexec.Fields("cleidentfac").Value = VB6.Format(Val(situcps2(situ).Fields(9)), "0")
            snapexec.Fields("specialite").Value = VB6.Format(Val(situcps2(situ).Fields(13)), "00")
            snapexec.Fields("zonetarif").Value = VB6.Format(Val(situcps2(situ).Fields(14)), "00")
            snapexec.Fields("modeexercice").Value = situcps2(situ).Fields(1)
            snapexec.Fields("codeconvention").Value = VB6.Format(Val(situcps2(situ).Fields(12)), "0")
            snapexec.Update(1)
        End If
        snapexec.Close()
        snapexec = Nothing
    End Sub
    ''' <summary>
    ''' Builds a LIKE pattern that also matches accented letters. "Cec" becomes "[cç][eéèêë][cç]",
    ''' and e is replaced before c so the inserted brackets are not rewritten. Input that already
    ''' contains "[" is returned unchanged, so applying the function twice does no harm.
    ''' </summary>
    Public Function trtaccentforlike(ByVal entree As String) As String
        If InStr(1, entree, "[") Then
            Return entree
        Else
            Dim sortie As String
            sortie = entree.Replace("e", "[eéèêë]")
            sortie = sortie.Replace("E", "[eéèêë]")
            sortie = sortie.Replace("c", "[cç]")
            sortie = sortie.Replace("C", "[cç]")
            Return sortie
        End If
    End Function
End Module
