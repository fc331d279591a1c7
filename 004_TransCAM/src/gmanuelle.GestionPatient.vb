' Loads one row of the patient table into the patient form's input boxes, and edits, deletes or
' inserts that row, all through the shared recordset accesbd32.dyna_patient. Each routine reopens
' that recordset with db_dyna_patient, using a query keyed by the ItemData of the entry selected
' in lispat. The module flags modpatient, suppatient and noupatient carry the chosen action from
' clicklist, mod_patient or sup_patient to val_patient. val_patient then updates the selected row,
' does nothing after a deletion, or adds a row with the next free identifier. Each write runs
' between BeginTrans and CommitTrans on the DAO engine.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System

Imports System.Reflection

Partial Module gmanuelle
    '1. Le m١dulo "gmanuelle" est associ٩ ~ l'objet "accesbd32.dyna_patient" (~ la table "patient") tout le long du programme.
    '2. L'objet "dyna_patient" s'ouvre au d٩but de l'ex٩cution par :
    '"accesbd32.db_dyna_patient(donnpatient.sqlstr)"
    '3. Le module "accesbd32" contient toutes les fonctions qui interviennent avec 
    '"dyna_patient" (choix des listes : "accesbd32.chargements" par exemple, etc...)
    '4. Le module "donnpatient" est lui aussi associ٩ ~ l'objet "accesbd32.dyna_patient",
    '   il contient les v٩ritables variables d'initialisation de la table.
    '6. Le choix de l'arborescence devant apparaitre dans la frmpatient s'effectue
    ' toujours par rapport a : "dyna_patient.fields("fcnom").value", par exemple. 
    'Lead des diff٩rents champs dans les zones de saisie du patient
    Sub clicklist()

        Dim a As String
        Dim j As Short
        ' Empties boxes 0 to 27 first, so a field that is null in the new row does not keep the
        ' previous patient's text; boxes 28 to 31 are not cleared here, but every found row sets
        ' them below.
        For j = 0 To 27
            frmpatient.Text_Renamed(j).Text = ""
        Next j
        ' A SelectedIndex of -1 means no list entry is selected, and then the boxes simply stay
        ' empty.
        If frmpatient.lispat.SelectedIndex > -1 Then
            ' A nonzero modpatient is what sends a later val_patient down its update path for this
            ' row instead of the insert path.
            modpatient = -1
            suppatient = 0
            noupatient = 0
            ' The row is looked up by the number stored as ItemData on the list entry, not by the
            ' entry's displayed text.
            a = "select * from patient where identifiant=" & vb6.GetItemData(frmpatient.lispat, frmpatient.lispat.SelectedIndex) & ""
            accesbd32.db_dyna_patient(a)
            ' EOF and BOF both true means the query returned no row.
            If Not (accesbd32.dyna_patient.EOF And accesbd32.dyna_patient.BOF) Then
                ' The file number is shown when it is non-empty; otherwise the identifier is shown
                ' instead, so box 0 is filled for every found row.
                If Not accesbd32.videsinull(dyna_patient.Fields("numdossier")) = "" Then
                    frmpatient.Text_Renamed(0).Text = dyna_patient.Fields("numdossier").Value
                Else
                    frmpatient.Text_Renamed(0).Text = dyna_patient.Fields("identifiant").Value
                End If
                If Not IsDBNull(dyna_patient.Fields("datecre").Value) Then
                    frmpatient.Text_Renamed(1).Text = VB6.Format(VB.DateAndTime.DateValue(VB.Trim(dyna_patient.Fields("datecre").Value)), "dd/mm/yyyy")
                End If
                If Not IsDBNull(dyna_patient.Fields("nom").Value) Then
                    frmpatient.Text_Renamed(2).Text = dyna_patient.Fields("nom").Value
                End If
                If Not IsDBNull(dyna_patient.Fields("nomjf").Value) Then
                    frmpatient.Text_Renamed(3).Text = dyna_patient.Fields("nomjf").Value
                End If
                If Not IsDBNull(dyna_patient.Fields("prenom").Value) Then
                    frmpatient.Text_Renamed(4).Text = dyna_patient.Fields("prenom").Value
                End If
                If Not IsDBNull(dyna_patient.Fields("adresse").Value) Then
                    frmpatient.Text_Renamed(5).Text = dyna_patient.Fields("adresse").Value
                End If
                If Not IsDBNull(dyna_patient.Fields("cp").Value) Then
                    frmpatient.Text_Renamed(6).Text = dyna_patient.Fields("cp").Value
                End If
                If Not IsDBNull(dyna_patient.Fields("ville").Value) Then
                    frmpatient.Text_Renamed(7).Text = dyna_patient.Fields("ville").Value
                End If
                'format lunaire
                If IsDBNull(dyna_patient.Fields("datelunaire").Value) Then
                    If Not IsDBNull(dyna_patient.Fields("dnaiss").Value) Then
                        frmpatient.Text_Renamed(8).Text = VB6.Format(VB.DateAndTime.DateValue(VB.Trim(dyna_patient.Fields("dnaiss").Value)), "dd/mm/yyyy")
                    Else
                        frmpatient.Text_Renamed(8).Text = ""
                    End If
                ElseIf Len(dyna_patient.Fields("datelunaire").Value) = 8 Then
                    ' The value is rearranged as text without any date parsing: characters 7–8,
                    ' then 5–6, then 1–4; for example "12345678" is shown as "78/56/1234".
                    frmpatient.Text_Renamed(8).Text = Mid(dyna_patient.Fields("datelunaire").Value, 7, 2) & "/" & Mid(dyna_patient.Fields("datelunaire").Value, 5, 2) & "/" & Left(dyna_patient.Fields("datelunaire").Value, 4)
                Else
                    frmpatient.Text_Renamed(8).Text = ""
                End If
                ' These end dates are formatted straight from the field, with no Trim or DateValue
                ' step, and a null explicitly blanks the box.
                If Not IsDBNull(dyna_patient.Fields("datefindroits").Value) Then
                    frmpatient.Text_Renamed(21).Text = VB6.Format(dyna_patient.Fields("datefindroits").Value, "dd/mm/yyyy")
                Else
                    frmpatient.Text_Renamed(21).Text = ""
                End If
                If Not IsDBNull(dyna_patient.Fields("datefincentpcent").Value) Then
                    frmpatient.Text_Renamed(22).Text = VB6.Format(dyna_patient.Fields("datefincentpcent").Value, "dd/mm/yyyy")
                Else
                    frmpatient.Text_Renamed(22).Text = ""
                End If
                If Not IsDBNull(dyna_patient.Fields("datefinmutuelle").Value) Then
                    frmpatient.Text_Renamed(28).Text = VB6.Format(dyna_patient.Fields("datefinmutuelle").Value, "dd/mm/yyyy")
                Else
                    frmpatient.Text_Renamed(28).Text = ""
                End If
                If Not IsDBNull(dyna_patient.Fields("nomassu").Value) Then
                    frmpatient.Text_Renamed(9).Text = dyna_patient.Fields("nomassu").Value
                End If
                If Not IsDBNull(dyna_patient.Fields("prenomassu").Value) Then
                    frmpatient.Text_Renamed(10).Text = dyna_patient.Fields("prenomassu").Value
                End If
                frmpatient.Text_Renamed(11).Text = accesbd32.videsinull(dyna_patient.Fields("adresseassu"))
                frmpatient.Text_Renamed(12).Text = accesbd32.videsinull(dyna_patient.Fields("cpassu"))
                frmpatient.Text_Renamed(13).Text = accesbd32.videsinull(dyna_patient.Fields("villeassu"))
                'VIVA
                frmpatient._Text_15.Text = EnleveBlancs(accesbd32.videsinull(dyna_patient.Fields("secuassu")))
                ' The loaded value is kept in a form field apart from the editable box, so it
                ' stays as loaded even if the user edits box 15.
                frmpatient.nirOriginalPatient = frmpatient._Text_15.Text '21122011
                frmpatient._Text_16.Text = accesbd32.videsinull(dyna_patient.Fields("clesecuassu"))
                frmpatient.cleNirOriginalPatient = frmpatient._Text_16.Text '21122011
                ' Numeric codes are zero-padded to a fixed width: regime to 2 digits, caissegest
                ' to 3 and centregest to 4, so 1 becomes "01", 12 becomes "012" and 345 becomes
                ' "0345". Values that are not numeric are shown unchanged.
                If IsNumeric(accesbd32.videsinull(dyna_patient.Fields("regime"))) Then
                    frmpatient.Text_Renamed(17).Text = VB6.Format(accesbd32.videsinull(dyna_patient.Fields("regime")), "00")
                Else
                    frmpatient.Text_Renamed(17).Text = accesbd32.videsinull(dyna_patient.Fields("regime"))
                End If
                If IsNumeric(accesbd32.videsinull(dyna_patient.Fields("caissegest"))) Then
                    frmpatient.Text_Renamed(18).Text = VB6.Format(accesbd32.videsinull(dyna_patient.Fields("caissegest")), "000")
                Else
                    frmpatient.Text_Renamed(18).Text = accesbd32.videsinull(dyna_patient.Fields("caissegest"))
                End If
                ' The value is read after padding, so it holds the padded text, for example "012"
                ' rather than "12".
                frmpatient.caisseOriginalPatient = frmpatient.Text_Renamed(18).Text '13122011
                If IsNumeric(accesbd32.videsinull(dyna_patient.Fields("centregest"))) Then
                    frmpatient.Text_Renamed(19).Text = VB6.Format(accesbd32.videsinull(dyna_patient.Fields("centregest")), "0000")
                Else
                    frmpatient.Text_Renamed(19).Text = accesbd32.videsinull(dyna_patient.Fields("centregest"))
                End If
                frmpatient.Text_Renamed(20).Text = accesbd32.videsinull(dyna_patient.Fields("codegestion"))
                frmpatient.Text_Renamed(23).Text = accesbd32.videsinull(dyna_patient.Fields("identmutuelle"))
                frmpatient.Text_Renamed(24).Text = accesbd32.videsinull(dyna_patient.Fields("garantiesmutuelle"))
                frmpatient.Text_Renamed(25).Text = accesbd32.videsinull(dyna_patient.Fields("noadhermut"))
                frmpatient.Text_Renamed(26).Text = accesbd32.videsinull(dyna_patient.Fields("typeimmat"))
                frmpatient.Text10.Text = VB6.Format(accesbd32.zerosinull(dyna_patient.Fields("ranggem")), "0")
                ' Checked only when both conditions hold: conventionreferent matches field 2 of
                ' vbcartecps.bloc1cps, and medecinreferent is True. Under Option Compare Text,
                ' this string comparison ignores case.
                If accesbd32.videsinull(dyna_patient.Fields("conventionreferent")) = vbcartecps.bloc1cps.Fields(2) And medecinreferent = True Then
                    frmpatient.Check2.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    frmpatient.Check2.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                ' Only the exact value "1" checks the box; any other value, including an empty
                ' one, unchecks it.
                If accesbd32.videsinull(dyna_patient.Fields("droitsmutuelle")) = "1" Then
                    frmpatient.Check1.CheckState = System.Windows.Forms.CheckState.Checked
                Else
                    frmpatient.Check1.CheckState = System.Windows.Forms.CheckState.Unchecked
                End If
                frmpatient.Text5.Text = VB.Trim(accesbd32.videsinull(dyna_patient.Fields("traitementAMC")))
                frmpatient.Text6.Text = VB.Trim(accesbd32.videsinull(dyna_patient.Fields("hotegestionnaireAMC")))
                frmpatient.Text4.Text = VB.Trim(accesbd32.videsinull(dyna_patient.Fields("domaineAMC")))
                frmpatient.Text3.Text = VB.Trim(accesbd32.videsinull(dyna_patient.Fields("routagefluxAMC")))
                frmpatient.aiguillageSTS.Text = VB.Trim(accesbd32.videsinull(dyna_patient.Fields("aiguillageSTS")))
                frmpatient.Text_Renamed(30).Text = VB.Trim(accesbd32.videsinull(dyna_patient.Fields("noamc")))
                frmpatient.Text_Renamed(31).Text = VB.Trim(accesbd32.videsinull(dyna_patient.Fields("noassureAMC")))
                If Not IsDBNull(dyna_patient.Fields("datedebutcomp").Value) Then
                    frmpatient.Text_Renamed(29).Text = VB6.Format(dyna_patient.Fields("datedebutcomp").Value, "dd/mm/yyyy")
                Else
                    frmpatient.Text_Renamed(29).Text = ""
                End If
                frmpatient.Text_Renamed(27).Text = accesbd32.videsinull(dyna_patient.Fields("qualite"))
                'CM
                If frmpatient.Combo1.Items.Count > 0 Then
                    frmpatient.Combo1.SelectedIndex = 0
                    While vb6.GetItemData(frmpatient.Combo1, frmpatient.Combo1.SelectedIndex) <> accesbd32.zerosinull(dyna_patient.Fields("libellecartevitale")) And (frmpatient.Combo1.SelectedIndex < frmpatient.Combo1.Items.Count - 1)
                        frmpatient.Combo1.SelectedIndex = frmpatient.Combo1.SelectedIndex + 1
                    End While
                End If
            Else
                MsgBox("Probleme")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Puts the form in edit mode for the selected patient, like clicklist, but reloads only the
    ''' name into box 2. The query is kept in donnpatient.sqlstr.
    ''' </summary>
    Sub mod_patient()
        If frmpatient.lispat.SelectedIndex > -1 Then
            modpatient = -1
            suppatient = 0
            noupatient = 0
            donnpatient.sqlstr = "select * from patient where identifiant=" & vb6.GetItemData(frmpatient.lispat, frmpatient.lispat.SelectedIndex) & ""
            accesbd32.db_dyna_patient(donnpatient.sqlstr)
            If Not (accesbd32.dyna_patient.EOF And accesbd32.dyna_patient.BOF) Then
                ' Makes the first returned row current before its field is read.
                accesbd32.dyna_patient.MoveFirst()
                frmpatient.Text_Renamed(2).Text = dyna_patient.Fields("nom").Value
            Else
                MsgBox("Probleme")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Deletes the selected patient row after the user confirms, then closes the form.
    ''' </summary>
    Sub sup_patient()
        Dim rep As Object
        If frmpatient.lispat.SelectedIndex > -1 Then
            ' Only an OK answer goes on; Cancel or closing the box leaves the row and the flags
            ' unchanged.
            rep = MsgBox("Voulez-vous vraiment supprimer ce patient ?", MsgBoxStyle.OKCancel, "Suppression patient")
            If rep = MsgBoxResult.Ok Then
                ' The flags are set only once the deletion is confirmed, so a cancel keeps the
                ' patient's edit mode.
                modpatient = 0
                suppatient = -1
                noupatient = 0
                donnpatient.sqlstr = "select * from patient where identifiant=" & vb6.GetItemData(frmpatient.lispat, frmpatient.lispat.SelectedIndex) & ""
                accesbd32.db_dyna_patient(donnpatient.sqlstr)
                ' If the row is no longer found, nothing is deleted and the form stays open.
                If Not (accesbd32.dyna_patient.EOF And accesbd32.dyna_patient.BOF) Then
                    accesbd32.dyna_patient.MoveFirst()
                    ' The delete is wrapped in a transaction and committed before the form closes.
                    DAODBEngine_definst.BeginTrans()
                    accesbd32.dyna_patient.Delete()
                    DAODBEngine_definst.CommitTrans()
                    frmpatient.Close()
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Saves the form according to the flags, in this order: an update of the selected row when
    ''' modpatient is nonzero, nothing when suppatient is nonzero, and otherwise an insert when
    ''' noupatient is nonzero.
    ''' </summary>
    Sub val_patient()
        Dim id_serveur As Object
        Dim valcmax As Object
        ' The update path needs both a selected list entry and a nonzero modpatient. If the row is
        ' not found, control falls through to the flag checks below.
        If frmpatient.lispat.SelectedIndex > -1 Then '*******  MODIFICAT3ION PATIENT
            If modpatient <> 0 Then
                donnpatient.sqlstr = "select * from patient where identifiant=" & vb6.GetItemData(frmpatient.lispat, frmpatient.lispat.SelectedIndex) & ""
                accesbd32.db_dyna_patient(donnpatient.sqlstr)
                If Not (accesbd32.dyna_patient.EOF And accesbd32.dyna_patient.BOF) Then
                    accesbd32.dyna_patient.MoveFirst()
                    ' The recordset is put into edit mode before maj_donnees_patient runs, and
                    ' Update follows it, so the field changes made by that call are written in one
                    ' committed transaction.
                    accesbd32.dyna_patient.Edit()
                    DAODBEngine_definst.BeginTrans()
                    maj_donnees_patient()
                    accesbd32.dyna_patient.Update()
                    DAODBEngine_definst.CommitTrans()
                    ' Leaving here keeps a successful update from also reaching the insert path
                    ' below.
                    Exit Sub
                End If
            End If
        End If
        ' After a confirmed sup_patient, suppatient is -1 and nothing is saved here.
        If suppatient <> 0 Then
            Exit Sub
        End If
        'FIN ENREGISTREMENT******************************************
        '********************************************
        If noupatient <> 0 Then
            ' The new identifier is the current maximum plus one, for example 41 gives 42. When
            ' the table is empty the maximum is null and the identifier becomes 0.
            donnpatient.sqlstr = "select max (identifiant) as [maxid] from patient"
            valcmax = accesbd32.base_patient.OpenRecordset(donnpatient.sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If IsDBNull(valcmax.fields("maxid").value) Then
                id_serveur = 0
            Else
                valcmax.MoveFirst()
                id_serveur = valcmax.fields("maxid").value + 1
            End If
            ' The insert happens only if no row already has that identifier; otherwise nothing is
            ' written.
            donnpatient.sqlstr = "select * from patient where identifiant=" & VB.Trim(Str(id_serveur)) & ""
            db_dyna_patient(donnpatient.sqlstr)
            If dyna_patient.EOF And dyna_patient.BOF Then
                DAODBEngine_definst.BeginTrans()
                dyna_patient.AddNew()
                dyna_patient.Fields("identifiant").Value = id_serveur
                ' All nine fc fields start with the same fixed value; because maj_donnees_patient
                ' runs afterwards, any of these fields it sets replaces that starting value.
                dyna_patient.Fields("fcnom").Value = -2147483640
                dyna_patient.Fields("fcprenom").Value = -2147483640
                dyna_patient.Fields("fcadresse").Value = -2147483640
                dyna_patient.Fields("fccp").Value = -2147483640
                dyna_patient.Fields("fcville").Value = -2147483640
                dyna_patient.Fields("fctel").Value = -2147483640
                dyna_patient.Fields("fctelp").Value = -2147483640
                dyna_patient.Fields("fcsecu").Value = -2147483640
                dyna_patient.Fields("fcdnaiss").Value = -2147483640
                maj_donnees_patient()
                dyna_patient.Update()
                DAODBEngine_definst.CommitTrans()
                ' After AddNew and Update, DAO leaves the current record where it was before
                ' AddNew. Reopening the query by the new identifier makes the inserted row current
                ' in the shared recordset.
                donnpatient.sqlstr = "select * from patient where identifiant=" & Trim(Str(id_serveur)) & ""
                db_dyna_patient(donnpatient.sqlstr)
            End If
        End If
    End Sub
End Module
