' Copies the patient entry form into the current patient record, loads a patient picked from the
' list into the care form, resets patient-specific billing state, and builds one row of the
' invoice act table. maj_donnees_patient and ok_choix_patient both work on the shared record
' dyna_patient: the first writes form fields into it, and the second fills it from the database
' and then hands off to the card and complementary-data loaders. editionactesfacture reads the
' saisiefse entries and the facfse prestations they point to, and returns RTF table cells for a
' single requested line. Because string comparison is set to Text, every string = and <> in these
' routines ignores letter case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.ServiceModel
Imports System.Security.Cryptography.X509Certificates
Imports Fisi
Partial Module gmanuelle


    ''' <summary>
    ''' Writes every entry field of frmpatient into the current row of dyna_patient. The caller must
    ''' have that row positioned and ready for editing, and the change is not saved here.
    ''' </summary>
    Sub maj_donnees_patient()
        Dim chaine As String
        Dim modifs As Boolean
        '------------------------------------------------------------------------------
        ' vérifier si le patient était enregistré à partir d'un flux réception
        '------------------------------------------------------------------------------
        If dyna_patient.Fields("tla_recup").Value Then
            If dyna_patient.Fields("nom").Value <> frmpatient.Text_Renamed(2).Text Then
                modifs = True
            End If
            If dyna_patient.Fields("prenom").Value <> frmpatient.Text_Renamed(4).Text Then
                modifs = True
            End If
            If IsDate(frmpatient.Text_Renamed(8).Text) Then
                If dyna_patient.Fields("dnaiss").Value <> CDate(frmpatient.Text_Renamed(8).Text) Then
                    modifs = True
                End If
            End If
            ' A value that is not a valid date, or is exactly 10 characters long, goes to
            ' mef_date_lunaire as typed. The comparison uses the same rule as the later write, so
            ' an unchanged lunar date is not counted as a modification.
            If Not IsDate(frmpatient.Text_Renamed(8).Text) Or VB.Len(frmpatient.Text_Renamed(8).Text) = 10 Then
                If dyna_patient.Fields("datelunaire").Value <> mef_date_lunaire(frmpatient.Text_Renamed(8).Text) Then
                    modifs = True
                End If
            End If

            ' Spaces are removed before comparing, which matches the stripped form stored at the
            ' write below. Without this, a number typed with spaces would always look modified.
            If dyna_patient.Fields("secuassu").Value <> frmpatient._Text_15.Text.Replace(" ", "") Then
                modifs = True
            End If
            If dyna_patient.Fields("clesecuassu").Value <> frmpatient._Text_16.Text Then
                modifs = True
            End If
            If dyna_patient.Fields("qualite").Value <> Val(frmpatient.Text_Renamed(27).Text) Then
                modifs = True
            End If
            If dyna_patient.Fields("regime").Value <> frmpatient.Text_Renamed(17).Text Then
                modifs = True
            End If
            If dyna_patient.Fields("caissegest").Value <> frmpatient.Text_Renamed(18).Text Then
                modifs = True
            End If
            If dyna_patient.Fields("centregest").Value <> frmpatient.Text_Renamed(19).Text Then
                modifs = True
            End If
            If dyna_patient.Fields("ranggem").Value <> frmpatient.Text10.Text Then
                modifs = True
            End If
            If modifs = True Then
                dyna_patient.Fields("tla_recup").Value = 0
            End If
        End If

        dyna_patient.Fields("nom").Value = frmpatient.Text_Renamed(2).Text
        dyna_patient.Fields("nomjf").Value = frmpatient.Text_Renamed(3).Text
        dyna_patient.Fields("prenom").Value = frmpatient.Text_Renamed(4).Text
        dyna_patient.Fields("adresse").Value = frmpatient.Text_Renamed(5).Text
        dyna_patient.Fields("cp").Value = frmpatient.Text_Renamed(6).Text
        dyna_patient.Fields("ville").Value = frmpatient.Text_Renamed(7).Text

        ' Other valid dates, for example a short form such as 1/2/80, are first normalised to
        ' dd/mm/yyyy so mef_date_lunaire always receives a 10-character string.
        If Not IsDate(frmpatient.Text_Renamed(8).Text) Or VB.Len(frmpatient.Text_Renamed(8).Text) = 10 Then
            dyna_patient.Fields("datelunaire").Value = mef_date_lunaire(frmpatient.Text_Renamed(8).Text)
        Else
            dyna_patient.Fields("datelunaire").Value = mef_date_lunaire(VB6.Format(CDate(frmpatient.Text_Renamed(8).Text), "dd/mm/yyyy"))
        End If

        ' dnaiss is only overwritten when the text parses as a date, so a partial or lunar date
        ' keeps the previous real birth date.
        If IsDate(frmpatient.Text_Renamed(8).Text) Then
            dyna_patient.Fields("dnaiss").Value = CDate(frmpatient.Text_Renamed(8).Text)
        End If

        dyna_patient.Fields("nomassu").Value = frmpatient.Text_Renamed(9).Text
        dyna_patient.Fields("prenomassu").Value = frmpatient.Text_Renamed(10).Text
        dyna_patient.Fields("adresseassu").Value = frmpatient.Text_Renamed(11).Text
        dyna_patient.Fields("cpassu").Value = frmpatient.Text_Renamed(12).Text
        dyna_patient.Fields("villeassu").Value = frmpatient.Text_Renamed(13).Text

        chaine = frmpatient._Text_15.Text
        chaine = chaine.Replace(" ", "")
        dyna_patient.Fields("secuassu").Value = chaine
        dyna_patient.Fields("clesecuassu").Value = frmpatient._Text_16.Text
        dyna_patient.Fields("regime").Value = frmpatient.Text_Renamed(17).Text
        dyna_patient.Fields("caissegest").Value = Val(frmpatient.Text_Renamed(18).Text)
        dyna_patient.Fields("centregest").Value = Val(frmpatient.Text_Renamed(19).Text)
        dyna_patient.Fields("codegestion").Value = frmpatient.Text_Renamed(20).Text

        dyna_patient.Fields("identmutuelle").Value = frmpatient.Text_Renamed(23).Text
        dyna_patient.Fields("garantiesmutuelle").Value = frmpatient.Text_Renamed(24).Text
        dyna_patient.Fields("noadhermut").Value = frmpatient.Text_Renamed(25).Text

        ' CheckState is stored as its numeric text, for example "1" when checked, and Trim removes
        ' the leading space that Str adds.
        dyna_patient.Fields("droitsmutuelle").Value = Trim(Str(frmpatient.Check1.CheckState))

        dyna_patient.Fields("datefinmutuelle").Value = nullsivide(frmpatient.Text_Renamed(28).Text)

        dyna_patient.Fields("routagefluxAMC").Value = frmpatient.Text3.Text
        dyna_patient.Fields("domaineAMC").Value = frmpatient.Text4.Text
        dyna_patient.Fields("traitementAMC").Value = frmpatient.Text5.Text
        dyna_patient.Fields("hotegestionnaireAMC").Value = frmpatient.Text6.Text
        dyna_patient.Fields("aiguillageSTS").Value = frmpatient.aiguillageSTS.Text

        dyna_patient.Fields("noamc").Value = frmpatient.Text_Renamed(30).Text
        dyna_patient.Fields("noassureAMC").Value = frmpatient.Text_Renamed(31).Text

        dyna_patient.Fields("datedebutcomp").Value = nullsivide(frmpatient.Text_Renamed(29).Text)
        dyna_patient.Fields("ranggem").Value = frmpatient.Text10.Text
        dyna_patient.Fields("typeimmat").Value = frmpatient.Text_Renamed(26).Text
        dyna_patient.Fields("qualite").Value = Val(frmpatient.Text_Renamed(27).Text)

        ' An empty end-of-rights date is stored as database null rather than passed to CDate,
        ' which would fail on an empty string.
        If frmpatient.Text_Renamed(21).Text = "" Then
            dyna_patient.Fields("datefindroits").Value = System.DBNull.Value
        Else
            dyna_patient.Fields("datefindroits").Value = CDate(frmpatient.Text_Renamed(21).Text)
        End If

        If frmpatient.Text_Renamed(22).Text = "" Then
            dyna_patient.Fields("datefincentpcent").Value = System.DBNull.Value
        Else
            dyna_patient.Fields("datefincentpcent").Value = CDate(frmpatient.Text_Renamed(22).Text)
        End If

        ' The card label is stored as the ItemData of the selected combo entry, or 0 when nothing
        ' is selected.
        If frmpatient.Combo1.SelectedIndex > -1 Then
            dyna_patient.Fields("libellecartevitale").Value = VB6.GetItemData(frmpatient.Combo1, frmpatient.Combo1.SelectedIndex)
        Else
            dyna_patient.Fields("libellecartevitale").Value = 0
        End If

        ' Ticking the box stores field 2 of bloc1cps as the referent convention. Unticking clears
        ' the value only if it is that same value, so a convention set by another practitioner is
        ' kept.
        If frmpatient.Check2.CheckState = System.Windows.Forms.CheckState.Checked Then
            dyna_patient.Fields("conventionreferent").Value = bloc1cps.Fields(2)
        Else
            If videsinull(dyna_patient.Fields("conventionreferent")) = bloc1cps.Fields(2) Then
                dyna_patient.Fields("conventionreferent").Value = ""
            End If
        End If

    End Sub
    ''' <summary>
    ''' Runs only when a patient is selected in lispat, whose ItemData holds the patient identifier
    ''' used both in the query and in identpatient.
    ''' </summary>
    Sub ok_choix_patient()
        If frmpatient.lispat.SelectedIndex > -1 Then
            sqlstr = "select * from patient where identifiant=" & VB6.GetItemData(frmpatient.lispat, frmpatient.lispat.SelectedIndex)
            identpatient = VB6.GetItemData(frmpatient.lispat, frmpatient.lispat.SelectedIndex)
            db_dyna_patient(sqlstr)
            ' The EOF and BOF test skips all loading when the query returns no row.
            If Not (dyna_patient.EOF And dyna_patient.BOF) Then
                dyna_patient.MoveFirst()
                'beneficiaire
                Formsoin.r(0).Text = videsinull(dyna_patient.Fields("secuassu"))
                Formsoin.r(1).Text = videsinull(dyna_patient.Fields("clesecuassu"))
                'patient
                Formsoin.t(3).Text = dyna_patient.Fields("prenom").Value
                Formsoin.r(10).Text = dyna_patient.Fields("nom").Value
                Formsoin.r(11).Text = dyna_patient.Fields("prenom").Value

                '========================================================================================================
                'cette procedure verifie l'existence d'une carte et initialise les données patient et bénéficiaire
                '========================================================================================================

                benec = 1
                ' benec is set to 1 before the card loader is called, and a value of 0 afterwards
                ' stops the loading before the complementary data steps.
                charger_vitale_manuel((benec))
                If benec = 0 Then
                    Exit Sub
                End If
                ' The received-stream patient data is loaded only when menu option mdfse(4) is
                ' checked, and it must come after the card data so that chdonfds runs last.
                If Formsoin.mdfse(4).Checked = True Then
                    charger_donnees_patient_tla()
                End If
                chdonfds()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears all complementary-cover, CMU and contract state carried over from the previous
    ''' patient so it cannot leak into the next invoice.
    ''' </summary>
    Sub razdonnesspatient()
        razcontratcomp()
        cetaitunecmu = False
        cetaitcmusortant = False
        facfse.ident.cc.numeroAMC = ""
        widentct = 0
        facfse.ident.cc.typecontrat = ""

        ' Pending complementary third-party or DRE requests are tied to the old patient, so the
        ' user is warned, the STS data is reset and both boxes are unticked.
        If (Formsoin.tpcomp.Checked = True) Or (Formsoin.DRE.Checked = True) Then
            MsgBox("Les demandes de tiers payant complémentaire sont réinitialisées")
            initSTSfds()
            If Formsoin.tpcomp.Checked = True Then Formsoin.tpcomp.CheckState = System.Windows.Forms.CheckState.Unchecked
            If Formsoin.DRE.Checked = True Then Formsoin.DRE.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        Dim balisesTP As Object = False
        contratcarte = ""
        enrmut.nocontrat = ""
        facfse.ident.topcmu = False

        ' The beneficiary counters are reset only when the card structure has been allocated. Only
        ' beneficiary index 1 is cleared.
        If VITALE.cbenef Is Nothing = False Then
            VITALE.cbenef(1).nbperdamo = 0
            VITALE.cbenef(1).nbpercc = 0
            VITALE.cbenef(1).nbmutuelle = 0
            VITALE.cbenef(1).nbpermutuelle = 0
            VITALE.cbenef(1).nbdonneescomp = 0
            VITALE.cbenef(1).nbrufcomp = 0
            VITALE.benef(1).FieldsCount = 0
        End If
        ' balisesTP is always False at this point, so AMO and AMC forcings are cleared whenever at
        ' least one forcing exists.
        If Not balisesTP Then
            If facfse.ident.nbforcageFACAMO > 0 Or facfse.ident.nbforcageFACAMC > 0 Then
                RAZforcageAMO()
                RAZforcageAMC()
            End If
        End If
        balisesTP = False
    End Sub
    Sub editionactesfacture(ByRef noligne As Object, ByRef S As String, ByRef nbcell As Object)
        Dim chcell As String
        Dim chfin As String
        Dim montnonrem, mtotpaye, mtot54, mtot56 As Double
        Dim i, j, nbpres As Short

        nbcell = 0
        chcell = "\cell"
        chfin = "\row"
        nbpres = 0
        mtot54 = 0
        mtot56 = 0
        ' Stops at the first entry with no prestation, with at most 201 entries. S is cleared only
        ' on the first pass, so the requested line's cells are appended to an empty string.
        For i = 0 To 200
            If saisiefse(i).prestasaisie = "" Then Exit For
            If i > 0 Then
            Else
                ' au 1er enregistrement, on repart d'une chaîne vide
                S = ""
            End If
            mtotpaye = 0
            montnonrem = 0
            For j = 0 To 100
                If facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed = "" Then Exit For
                nbpres = nbpres + 1
                ' Once the counter passes the requested line, that line has already been written
                ' and the routine returns without building later lines.
                If nbpres > noligne Then
                    Exit Sub
                End If
                If nbpres = noligne Then
                    S = S & " " & saisiefse(i).datesaisie & chcell
                    S = S & " " & facfse.prest(saisiefse(i).prestfac(j)).detaildent & chcell
                    S = S & " " & facfse.prest(saisiefse(i).prestfac(j)).presta_Renamed & chcell
                    S = S & " " & VB6.Format(facfse.prest(saisiefse(i).prestfac(j)).coefficient, "###0.0") & chcell
                    S = S & " " & VB6.Format(facfse.prest(saisiefse(i).prestfac(j)).prixunitaire, "######0.00") & chcell
                    S = S & " " & VB6.Format(facfse.prest(saisiefse(i).prestfac(j)).montantpaye, "######0.00") & chcell
                    ' The last column is the full amount paid unless AMO third-party payment is
                    ' on. In that case it is the paid amount minus the rounded reimbursed part:
                    ' paid 30, base 23 and rate 70 give 30 − 16.10 = 13.90, if arrondi1 leaves
                    ' these values unchanged.
                    If facfse.ident.tpamo <> "O" Then
                        S = S & " " & VB6.Format(arrondi1(facfse.prest(saisiefse(i).prestfac(j)).montantpaye), "######0.00")
                    Else
                        S = S & " " & VB6.Format(arrondi1(facfse.prest(saisiefse(i).prestfac(j)).montantpaye) - arrondi1(arrondi1(facfse.prest(saisiefse(i).prestfac(j)).baseremb) * facfse.prest(saisiefse(i).prestfac(j)).tauxremb / 100#), "######0.00")
                    End If
                    nbcell = 6
                End If
                ' Per-entry sums are always accumulated, even for lines not requested, because a
                ' later subtotal or total line may need them. The unpaid part always uses the
                ' third-party formula, whatever the tpamo setting.
                mtotpaye = mtotpaye + facfse.prest(saisiefse(i).prestfac(j)).montantpaye
                montnonrem = montnonrem + arrondi1(facfse.prest(saisiefse(i).prestfac(j)).montantpaye) - arrondi1(arrondi1(facfse.prest(saisiefse(i).prestfac(j)).baseremb) * facfse.prest(saisiefse(i).prestfac(j)).tauxremb / 100#)

                mtot54 = mtot54 + facfse.prest(saisiefse(i).prestfac(j)).montantpaye
                mtot56 = mtot56 + arrondi1(facfse.prest(saisiefse(i).prestfac(j)).montantpaye) - arrondi1(arrondi1(facfse.prest(saisiefse(i).prestfac(j)).baseremb) * facfse.prest(saisiefse(i).prestfac(j)).tauxremb / 100#)
            Next j
            nbpres = nbpres + 1
            If nbpres = noligne Then
                ' The five empty cells after the label push the two amounts into the paid-amount
                ' and last columns, matching the prestation rows.
                S = S & " Sous-total :" & chcell & chcell & chcell & chcell & chcell
                S = S & " " & VB6.Format(mtotpaye, "######0.00") & chcell & " " & VB6.Format(montnonrem, "######0.00")
                nbcell = 6
            End If

        Next i
        ' The grand-total line comes after the subtotal of the last entry and uses the sums
        ' collected over all entries.
        nbpres = nbpres + 1
        If nbpres = noligne Then
            S = S & " Total" & chcell & chcell & chcell & chcell & chcell
            S = S & " " & VB6.Format(mtot54, "######0.00") & chcell & " " & VB6.Format(mtot56, "######0.00")
            nbcell = 6
        End If
    End Sub

End Module
