' Converts amounts between two currency codes with a fixed rate and saves the current claim's
' billing to the database: one row per billed service into actes, and one row per payment into
' paiements, plus optional third-party rows. savpaiements calls enregactes and then enregpaiement.
' Both read the shared claim state (facfse, saisiefse, indicefse, ereglement) and Formsoin's
' fields, and both reuse the module-level recordset dnr. Payment ids come from the current
' maximum, probed upward for free values. savprixixranix opens a second database named in a
' practitioner's ini file, finds the patient's folder there and appends the claim's services and
' total to today's consultation row.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module mpaiements
''' <summary>
''' Shared recordset reused by enregactes and enregpaiement. Each query replaces it, so it only
''' holds the last statement opened.
''' </summary>
Public dnr As DAO.Recordset
''' <summary>
''' Module-level loop index for enregpaiement's payment loop. Code that reads it outside that loop
''' sees nbpai + 1 once the loop ends.
''' </summary>
Public PAI_INDP As Short
Public bqmed As DAO.Recordset
''' <summary>
''' Fixed factor: eurofranc multiplies by it and franceuro divides by it.
''' </summary>
Public Const tauxeuro As Double = 6.55957
Public sigleeuro As String

''' <summary>
''' Returns the amount unchanged when devisetarif and devisepaiement are equal. Otherwise a
''' devisetarif of 1 sends it through franceuro, and any other value sends it through eurofranc.
''' </summary>
Function conversiondevisetarif(ByRef montant As Double) As Double
    If declare32.devisetarif = declare32.devisepaiement Then
        conversiondevisetarif = montant
    ElseIf declare32.devisetarif = 1 Then
        conversiondevisetarif = franceuro(montant)
    Else
        conversiondevisetarif = eurofranc(montant)
    End If
End Function

''' <summary>
''' Mirror of conversiondevisetarif: equal codes return the amount unchanged, a devisetarif of 0
''' uses franceuro, and anything else uses eurofranc.
''' </summary>
Function conversiondevisepaiement(ByRef montant As Double) As Double
    If declare32.devisetarif = declare32.devisepaiement Then
        conversiondevisepaiement = montant
    ElseIf declare32.devisetarif = 0 Then
        conversiondevisepaiement = franceuro(montant)
    Else
        conversiondevisepaiement = eurofranc(montant)
    End If
End Function

Function convfranceurotext(ByRef entree As String) As Double
    Dim xx As Double
    ' Option Strict Off lets the string convert implicitly to Double. A non-numeric string raises
    ' InvalidCastException here.
    xx = entree
    convfranceurotext = eurofranc(xx)
End Function

Function eurofranc(ByRef entree As Double) As Double
    ' Rounds with arrondi1 both before and after the multiplication. With 10, the product before
    ' the outer rounding is 10 × 6.55957 = 65.5957, if arrondi1 leaves 10 as is.
    eurofranc = arrondi1(arrondi1(entree) * tauxeuro)
End Function

Function franceuro(ByRef entree As Double) As Double
    ' Same double rounding as eurofranc, but dividing by the rate.
    franceuro = arrondi1(arrondi1(entree) / tauxeuro)
End Function

''' <summary>
''' Writes one actes row per billed service of the current claim, only when the claim has no actes
''' rows yet; existing rows are left untouched.
''' </summary>
Sub enregactes()
'enregistrement des actes facturés dans la table actes
Dim x As Short
Dim y As Short
    '
    sqlstr = "select * from actes where nofse=" & Trim(Str(facfse.ident.nofse(indicefse))) & " order by nofse"
    dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
    ' An empty result means the claim number is new, so the rows are added to this same dynaset.
    If dnr.EOF And dnr.BOF Then
        '
        x = 0
        ' Outer loop over the entered lines saisiefse(0..201), stopping at the first line with no
        ' prestasaisie.
        Do
            If saisiefse(x).prestasaisie = "" Then Exit Do
            y = 0
            ' Inner loop over all 202 prestfac slots of the line. It does not stop at an empty
            ' slot; it skips any slot whose service has an empty presta_Renamed.
            Do
                If facfse.prest(saisiefse(x).prestfac(y)).presta_Renamed <> "" Then
                    dnr.AddNew()
                    dnr.Fields("nofse").Value = facfse.ident.nofse(indicefse)
                    '
                    'date
                    dnr.Fields("DateFSE").Value = CDate(saisiefse(x).datesaisie)
                    'Code professionnel
                    dnr.Fields("IdPS").Value = identtableprat
                    'patient
                    dnr.Fields("idpatient").Value = identpatient
                    '
                    dnr.Fields("prixacte").Value = facfse.prest(saisiefse(x).prestfac(y)).montantpaye
                    ' Currency letter comes from devisetarif: 0 gives "F", any other value gives
                    ' "E".
                    If declare32.devisetarif = 0 Then dnr.Fields("monnaie").Value = "F" Else dnr.Fields("monnaie").Value = "E"
                    dnr.Fields("coefficient").Value = facfse.prest(saisiefse(x).prestfac(y)).coefficient
                    dnr.Fields("quantite").Value = facfse.prest(saisiefse(x).prestfac(y)).quantite
                    dnr.Fields("diviseur").Value = facfse.prest(saisiefse(x).prestfac(y)).diviseur
                    dnr.Fields("Prestation").Value = facfse.prest(saisiefse(x).prestfac(y)).presta_Renamed
                    ' Patient name is surname and first name from the form, joined with a space
                    ' and not truncated here.
                    dnr.Fields("patient").Value = Formsoin.t(2).Text & " " & Formsoin.t(3).Text
                    dnr.Update()
                    '
                End If
                y = y + 1
                ' The exit test comes after the increment, so the indices run from 0 to 201.
                If y > 201 Then Exit Do
            Loop
            x = x + 1
            If x > 201 Then Exit Do
        Loop
    Else
        'modification
    End If
    '
End Sub

''' <summary>
''' Inserts one paiements row per entered payment, then extra rows for the third-party amounts when
''' those boxes are checked. Returns 0 on success and -1 when no free payment id is found.
''' </summary>
Function enregpaiement() As Integer
'enregistrement des paiements associés à la fse
Dim mmm As Short
Dim z As Integer
Dim nbpaitp As Short
    '
    'calcul du nombre de tiers payant
    If Formsoin.tpamo.CheckState = 1 Then nbpaitp = nbpaitp + 1
    If Formsoin.tpcomp.CheckState = 1 Then nbpaitp = nbpaitp + 1
    '
    sqlstr = "select max (identpaiement) as [maxpai] from paiements"
    ' Reads the highest existing payment id; new ids are assigned upward from it.
    dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
    If dnr.EOF And dnr.BOF Then
        MsgBox("Enregistrement des paiements impossible ")
        enregpaiement = -1 '08/07/98
        Exit Function
    Else
        ' z starts at that maximum, passed through zerosinull. Each insert increments z first, so
        ' a maximum of 120 makes the first candidate 121.
        z = zerosinull((dnr.Fields("maxpai")))
        ' One row per payment, from ereglement.pai(1) to ereglement.pai(nbpai).
        For PAI_INDP = 1 To ereglement.nbpai
            '
            Do
                z = z + 1
                sqlstr = "select * from paiements where identpaiement=" & Trim(Str(z)) & ""
                ' Probes whether id z already exists. When it is free, the empty dynaset opened on
                ' paiements is kept in dnr and receives the AddNew below.
                dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If Not (dnr.EOF And dnr.BOF) Then
                    ' mmm counts taken ids across all payments and both extra rows, and is never
                    ' reset. The fifth collision in the whole call aborts with -1, leaving any
                    ' rows already written in place. Example: if ids 121 and 122 exist, mmm
                    ' becomes 2 and 123 is used.
                    mmm = mmm + 1
                    If mmm >= 5 Then
                        MsgBox("Enregistrement des paiements impossible ")
                        enregpaiement = -1 '08/07/98
                        dnr.Close()
                        dnr = Nothing
                        Exit Function
                    End If
                Else
                    Exit Do
                End If
            Loop
            '
            dnr.AddNew()
            ' The amount due is stored equal to the amount paid for ordinary payments.
            dnr.Fields("nofse").Value = facfse.ident.nofse(indicefse)
            'montant verse
            dnr.Fields("montantpaye").Value = ereglement.pai(PAI_INDP).montantpaye
            'montant du
            dnr.Fields("montantdu").Value = ereglement.pai(PAI_INDP).montantpaye
            'montant total de la facture
            dnr.Fields("montanttotal").Value = facfse.ident.mttotal
            dnr.Fields("novisite").Value = facfse.ident.nofse(indicefse)
            ' Patient name is trimmed, joined and cut to 50 characters, unlike in actes.
            dnr.Fields("patient").Value = Left(Trim(Formsoin.t(2).Text) & " " & Trim(Formsoin.t(3).Text), 50)
            'payeur
            If ereglement.pai(PAI_INDP).payeur <> "" Then
                ' Payer text is cut to 50 characters. A payment with no payer takes the payer of
                ' the last payment (index nbpai); if both are empty, the field is not set.
                If Len(ereglement.pai(PAI_INDP).payeur) <= 50 Then
                    dnr.Fields("payeur").Value = ereglement.pai(PAI_INDP).payeur
                Else
                    dnr.Fields("payeur").Value = Left(ereglement.pai(PAI_INDP).payeur, 50)
                End If
            ElseIf ereglement.pai(ereglement.nbpai).payeur <> "" Then
                If Len(ereglement.pai(ereglement.nbpai).payeur) <= 50 Then
                    dnr.Fields("payeur").Value = ereglement.pai(ereglement.nbpai).payeur
                Else
                    dnr.Fields("payeur").Value = Left(ereglement.pai(ereglement.nbpai).payeur, 50)
                End If
            End If
            'CMU
            If ereglement.pai(PAI_INDP).hp <> 0 Then dnr.Fields("hp").Value = "1" Else dnr.Fields("hp").Value = "0"
            'praticien
            dnr.Fields("identps").Value = identtableprat
            dnr.Fields("identpatient").Value = identpatient
            'devise
            dnr.Fields("devise").Value = ereglement.pai(PAI_INDP).monnaie
            'date de paiement
            dnr.Fields("datefds").Value = Formsoin.datefds.Text
            ' All three dates take the same text from the form's datefds field.
            dnr.Fields("datepaiement").Value = Formsoin.datefds.Text
            dnr.Fields("datevisite").Value = Formsoin.datefds.Text
            'banque de remise
            dnr.Fields("remisenbanque").Value = ""
            '
            If ereglement.pai(PAI_INDP).typetp <> 0 Then
                ' For a third-party payment, the mode is always "9" and the type code depends on
                ' typetp: 1 and 5 give DIF, 2 and 3 give CPAM, 4 gives AMG. Any other value leaves
                ' both fields unset.
                dnr.Fields("banquepayeur").Value = ""
                Select Case ereglement.pai(PAI_INDP).typetp
                    Case 1 'Mutuelle
                        dnr.Fields("modereglement").Value = "9"
                        dnr.Fields("typetierspayant").Value = "DIF"
                    Case 2 'CPAM
                        dnr.Fields("modereglement").Value = "9"
                        dnr.Fields("typetierspayant").Value = "CPAM"
                    Case 3
                        dnr.Fields("modereglement").Value = "9"
                        dnr.Fields("typetierspayant").Value = "CPAM"
                    Case 4
                        dnr.Fields("modereglement").Value = "9"
                        dnr.Fields("typetierspayant").Value = "AMG"
                    Case 5
                        dnr.Fields("modereglement").Value = "9"
                        dnr.Fields("typetierspayant").Value = "DIF"
                End Select
            Else
                'type de tp
                dnr.Fields("typetierspayant").Value = ""
                'mode de reglement
                If VB6.GetItemData(Formsoin.Comboreglement, ereglement.pai(PAI_INDP).modereg) < 10 Then
                    ' Otherwise the mode is the ItemData of the combo entry at index modereg;
                    ' values of 10 or more are stored as 0.
                    dnr.Fields("modereglement").Value = VB6.GetItemData(Formsoin.Comboreglement, ereglement.pai(PAI_INDP).modereg)
                Else
                    dnr.Fields("modereglement").Value = 0
                End If
                'banque du payeur
                If ereglement.pai(PAI_INDP).modereg = 0 Then
                    ' Combo indices 0 and 3 store no payer bank; every other index stores the
                    ' trimmed codbanq.
                    dnr.Fields("banquepayeur").Value = ""
                ElseIf ereglement.pai(PAI_INDP).modereg = 3 Then
                    dnr.Fields("banquepayeur").Value = ""
                Else
                    dnr.Fields("banquepayeur").Value = Trim(ereglement.pai(PAI_INDP).codbanq)
                End If
            End If
            '
            dnr.Fields("identpaiement").Value = z
            dnr.Update()
            '
        Next PAI_INDP
        '
        '
        If (Formsoin.tpamo.CheckState = 1) And (montantr1910 <> 0) Then
            ' Same id probing as above, continuing from the last z and the running mmm count.
            Do
                z = z + 1
                sqlstr = "select * from paiements where identpaiement=" & Trim(Str(z)) & ""
                dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If Not (dnr.EOF And dnr.BOF) Then
                    mmm = mmm + 1
                    If mmm >= 5 Then
                        MsgBox("Enregistrement des paiements TPAMO impossible ")
                        enregpaiement = -1 '08/07/98
                        Exit Function
                    End If
                Else
                    Exit Do
                End If
            Loop
            '
            dnr.AddNew()
            '
            dnr.Fields("nofse").Value = facfse.ident.nofse(indicefse)
            'montant verse
            dnr.Fields("montantpaye").Value = 0
            'montant du
            dnr.Fields("montantdu").Value = montantr1910
            'montant total de la facture
            dnr.Fields("montanttotal").Value = facfse.ident.mttotal
            dnr.Fields("novisite").Value = facfse.ident.nofse(indicefse)
            dnr.Fields("patient").Value = Left(Trim(Formsoin.t(2).Text) & " " & Trim(Formsoin.t(3).Text), 50)
            'cmu
            dnr.Fields("hp").Value = ""
            'praticien
            dnr.Fields("identps").Value = identtableprat
            dnr.Fields("identpatient").Value = identpatient
            'date de paiement
            dnr.Fields("datefds").Value = Formsoin.datefds.Text
            dnr.Fields("datepaiement").Value = Formsoin.datefds.Text
            dnr.Fields("datevisite").Value = Formsoin.datefds.Text
            'banque de remise
            dnr.Fields("remisenbanque").Value = ""
            dnr.Fields("modereglement").Value = "9"
            dnr.Fields("typetierspayant").Value = "CPAM"
            dnr.Fields("payeur").Value = "CPAM"
            ' Unlike ordinary payments, the currency here comes from devisetarif ("F" for 0,
            ' otherwise "E").
            If declare32.devisetarif = 0 Then dnr.Fields("devise").Value = "F" Else dnr.Fields("devise").Value = "E"
            '
            dnr.Fields("identpaiement").Value = z
            dnr.Update()
        End If
        '
        If (Formsoin.tpcomp.CheckState = 1) And (montantc1910 <> 0) Then
            ' Same pattern for the montantc1910 amount when tpcomp is checked, with payer and type
            ' COMP.
            Do
                z = z + 1
                sqlstr = "select * from paiements where identpaiement=" & Trim(Str(z)) & ""
                dnr = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
                If Not (dnr.EOF And dnr.BOF) Then
                    mmm = mmm + 1
                    If mmm >= 5 Then
                        MsgBox("Enregistrement des paiements TPAMO impossible ")
                        enregpaiement = -1 '08/07/98
                        Exit Function
                    End If
                Else
                    Exit Do
                End If
            Loop
            '
            dnr.AddNew()
            '
            dnr.Fields("nofse").Value = facfse.ident.nofse(indicefse)
            'montant verse
            dnr.Fields("montantpaye").Value = 0
            'montant du
            dnr.Fields("montantdu").Value = montantc1910
            'montant total de la facture
            dnr.Fields("montanttotal").Value = facfse.ident.mttotal
            dnr.Fields("novisite").Value = facfse.ident.nofse(indicefse)
            dnr.Fields("patient").Value = Left(Trim(Formsoin.t(2).Text) & " " & Trim(Formsoin.t(3).Text), 50)
            'cmu
            dnr.Fields("hp").Value = ""
            'praticien
            dnr.Fields("identps").Value = identtableprat
            dnr.Fields("identpatient").Value = identpatient
            'date de paiement
            dnr.Fields("datefds").Value = Formsoin.datefds.Text
            dnr.Fields("datepaiement").Value = Formsoin.datefds.Text
            dnr.Fields("datevisite").Value = Formsoin.datefds.Text
            'banque de remise
            dnr.Fields("remisenbanque").Value = ""
            dnr.Fields("modereglement").Value = "9"
            dnr.Fields("typetierspayant").Value = "COMP"
            dnr.Fields("payeur").Value = "COMP"
            If declare32.devisetarif = 0 Then dnr.Fields("devise").Value = "F" Else dnr.Fields("devise").Value = "E"
            '
            dnr.Fields("identpaiement").Value = z
            dnr.Update()
        End If
        '
        enregpaiement = 0
        '
    End If
    '
End Function

''' <summary>
''' The actes rows are written before the payments; both use the same claim number
''' facfse.ident.nofse(indicefse).
''' </summary>
Sub savpaiements()
Dim x As Integer
    '
    enregactes()
    x = enregpaiement()
    '
End Sub

'-----------------------------------------------------------------------------------
Public Sub savprixixranix()
'-----------------------------------------------------------------------------------
'Enregistrement hors AS400
'Si l'acte a ete enregistre AS400 et hors AS400
'01/03/2005 passage idps a texte
'
Dim bdf As DAO.Database
' Finds the practitioner's ini file and the database it names, identifies the patient's folder
' number there, and appends this claim's services and total to today's consultation row. Every
' failed step closes what it opened and returns silently.
Dim rdf As DAO.Recordset
Dim rdp As DAO.Recordset
Dim xx As Integer
    '
    sqlstr = "select * from praticien where idps=" & Trim(vbcartecps.identtableprat) & ""
    rdf = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
    ' No praticien row for identtableprat means there is nothing to update.
    If rdf.EOF And rdf.BOF Then Exit Sub
    rdf.MoveFirst()
    ' The ini path in chefini must be non-empty and name an existing file.
    If videsinull(rdf.Fields("chefini")) = "" Then rdf.Close() : Exit Sub
    If Dir(videsinull(rdf.Fields("chefini")), FileAttribute.Normal) = "" Then rdf.Close() : Exit Sub
    Dim cb As String
    cb = Space(255)
    ' The Win32 call copies [path] mdb into the 255-space buffer and returns the character count.
    ' Left(cb, xx) is the database path without the padding.
    xx = GetPrivateProfileString("path", "mdb", "", cb, 255, rdf.Fields("chefini").Value)
    If Left(cb, xx) = "" Then rdf.Close() : Exit Sub
    If Dir(Left(cb, xx), FileAttribute.Normal) = "" Then rdf.Close() : Exit Sub
    ' Opens the second database non-exclusive and writable, since the consultation row is edited
    ' later.
    bdf = DAODBEngine_definst.OpenDatabase(Left(cb, xx), False, False)
    sqlstr = ""
    '
    'le numero de dossier AS400
    Dim nodossier As Integer
    '
    If IsDate(Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4)) Then
        ' The card's birth date is read as YYYYMMDD. It is tested as dd/mm/yyyy, but written into
        ' the Jet literal as #mm/dd/yyyy#. Example: 19650412 is tested as 12/04/1965 and queried
        ' as #04/12/1965#.
        sqlstr = "select count(*) as nomb from patient where nom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))) & "'" & " and prenom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_PRENOM))) & "' and dnaiss=#" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4) & "#"
        If sqlstr = "" Then
            rdf.Close()
            rdf = Nothing
            bdf.Close()
            Exit Sub
        End If
        '
        rdp = bdf.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If rdp.BOF Or rdp.EOF Then
            rdf.Close()
            rdf = Nothing
            rdp.Close()
            rdp = Nothing
            bdf.Close()
            Exit Sub
        End If
        ' The update goes ahead only when exactly one patient matches surname, first name and
        ' birth date; zero or several matches abort.
        If rdp.Fields("nomb").Value <> 1 Then
            rdf.Close()
            rdf = Nothing
            rdp.Close()
            rdp = Nothing
            bdf.Close()
            Exit Sub
        Else
            'recherche du numero de dossier
            rdp.Close()
            rdp = Nothing
            sqlstr = "select identifiant from patient where nom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))) & "'" & " and prenom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_PRENOM))) & "' and dnaiss=#" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 5, 2) & "/" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 7, 2) & "/" & Mid$(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 1, 4) & "#"
            rdp = bdf.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rdp.BOF Or rdp.EOF Then
                rdf.Close()
                rdf = Nothing
                rdp.Close()
                rdp = Nothing
                bdf.Close()
                Exit Sub
            Else
                ' Second query on the same criteria fetches the folder number of that single
                ' match.
                nodossier = rdp.Fields("identifiant").Value
                rdp.Close()
                rdp = Nothing
            End If
        End If
    Else
        'recherche dans le ini
        nodossier = GetPrivateProfileint("dossier", "patient", 0, rdf.Fields("chefini").Value)
        ' Without a valid birth date, the folder number comes from [dossier] patient in the ini (0
        ' when missing). It is used only if exactly one patient with that folder number also
        ' matches the card's names.
        If nodossier > 0 Then
            sqlstr = "select count(*) as nomb from patient where nom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))) & "'" & " and prenom like '" & trtaccentforlike(epuresql(VITALE.benef(benec).Fields(VITALE_PRENOM))) & "' and identifiant=" & VB6.Format(nodossier, "#######0")
            If sqlstr = "" Then
                rdf.Close()
                rdf = Nothing
                bdf.Close()
                Exit Sub
            End If
            rdp = bdf.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rdp.EOF And rdp.EOF Then
                rdf.Close()
                rdf = Nothing
                rdp.Close()
                rdp = Nothing
                bdf.Close()
                Exit Sub
            End If
            If rdp.Fields("nomb").Value <> 1 Then
                rdf.Close()
                rdf = Nothing
                rdp.Close()
                rdp = Nothing
                bdf.Close()
                Exit Sub
            End If
            rdp.Close()
            rdp = Nothing
        End If
    End If
    rdf.Close()
    rdf = Nothing
    ' A folder number of 0 or less, from either route, ends the update.
    If nodossier <= 0 Then bdf.Close() : Exit Sub
    ' Selects the consultation rows of that folder dated today; only the first row returned is
    ' edited.
    sqlstr = "select * from consultation where identifiant=" & VB6.Format(nodossier, "#######0") & " and cdate(date)=datevalue('" & VB6.Format(Now, "dd/mm/yyyy") & "')"
    rdp = bdf.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenDynaset)
    If rdp.BOF And rdp.EOF Then
        rdp.Close()
        rdp = Nothing
        bdf.Close()
        Exit Sub
    End If
    Dim actes As String
    Dim prix As String
    '
    actes = ""
    prix = ""
    Dim indy As Integer
    Try
        '
        If videsinull(rdp.Fields("actes")) <> "" Then
            actes = rdp.Fields("actes").Value & " "
            '
        End If
        If videsinull(rdp.Fields("prix")) <> "" Then
            prix = rdp.Fields("prix").Value & " / "
            '
        End If
        ' Appends each entered service code followed by a space, stopping at the first empty entry
        ' or after 202 entries.
        For indy = 0 To 201
            If saisiefse(indy).prestasaisie = "" Then Exit For
            actes = actes & saisiefse(indy).prestasaisie & " "
            '
        Next indy
        ' Adds the claim total to the previous prices after " / ". Example: existing prix "25.00"
        ' and a total of 30 give "25.00 / 30.00".
        prix = prix & VB6.Format(facfse.ident.mttotal, "#########.00")
        ' Both texts are cut to 50 characters before saving, so long histories lose their tail.
        If Len(actes) > 50 Then actes = Mid$(actes, 1, 50)
        If Len(prix) > 50 Then prix = Mid$(prix, 1, 50)
        '
        rdp.Edit()
        rdp.Fields("prix").Value = prix
        rdp.Fields("actes").Value = actes
        rdp.Update()
        '
    Catch expp As Exception
        ' Any failure while building or saving the values is only reported; the recordset and
        ' database are still closed below.
        MsgBox("Erreur lors de la mise à jour du prix de l'acte " & expp.Message & vbCrLf & "Valeurs : ")
    End Try
    '
    rdp.Close()
    rdp = Nothing
    bdf.Close()
End Sub

End Module
