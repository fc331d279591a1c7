' Filters, recalculates and acts on a third-party payment tracking grid. The filter controls'
' change handlers (ignored while enchargement is true) set bSelectChange and restart Timer1, so a
' burst of changes ends in a single reload on the next tick. Timer1_Tick reloads the list, reads
' the selected row's invoice number through grilledonnefacture and fills the detail panes for it.
' montanttotalregle totals the payment returns for an invoice and raises status flags.
' rapportDeReclamationDisponible compares that total with the amounts due to set typeErreurAmo and
' typeErreurAmc, which envoyerRapportReclamation later passes on when it launches a claim report.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Public Class ftableausuivitierspayants
	Inherits System.Windows.Forms.Form

	'UPGRADE_WARNING: L'événement RBToutes.CheckedChanged peut se déclencher lorsque le formulaire est initialisé. En savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub RBToutes_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RBToutes.CheckedChanged
		' Skipped while enchargement is true, so setting up the form does not trigger a reload.
		' Turning the timer off and back on restarts its interval, so the reload waits for a pause
		' in changes.
		If Not enchargement Then
			bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
	End Sub
	
	'UPGRADE_WARNING: L'événement RBnonrapprochees.CheckedChanged peut se déclencher lorsque le formulaire est initialisé. En savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub RBnonrapprochees_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RBnonrapprochees.CheckedChanged
		If Not enchargement Then
			bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
	End Sub
	
	'UPGRADE_WARNING: L'événement RBrapprochees.CheckedChanged peut se déclencher lorsque le formulaire est initialisé. En savoir plus : 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="88B12AE1-6DE0-48A0-86F1-60C0686C026A"'
	Private Sub RBrapprochees_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RBrapprochees.CheckedChanged
		If Not enchargement Then
			bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
	End Sub
	
    ''' <summary>
    ''' The combo and text-box handlers below use the same restart, so typing several characters
    ''' leads to one LoadFS call rather than one per keystroke.
    ''' </summary>
    Private Sub comboPrat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles comboPrat.SelectedIndexChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub cPatient_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cPatient.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub cNoSS_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoSS.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub cDateFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cDateFSE.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub cNoFSE_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoFSE.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

    Private Sub cNoLot_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cNoLot.TextChanged
        If Not enchargement Then
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
    End Sub

	''' <summary>
	''' Acts as a one-shot reload. It does work only when bSelectChange was set by a filter or
	''' action handler, and it turns the timer off at the end so it does not fire again until the
	''' next change.
	''' </summary>
	Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
		Dim wnofse As Integer
        If bSelectChange Then
            Cursor = Cursors.WaitCursor
            ' LoadFS runs before the selection is read, so the detail panes follow the row
            ' selected after the reload.
            LoadFS()
            PositionnerBoutons(False)
			bSelectChange = False
            If Listefs.SelectedCells.Count > 0 Then
                ' A row whose column 1 text has no usable "/" stops here, and the detail panes are
                ' left unfilled.
                If Not grilledonnefacture(Listefs, Listefs.SelectedCells(0).RowIndex, wnofse) Then
                    Cursor = Cursors.Default
					Exit Sub
				End If
                ' The same invoice number feeds every detail pane. Some fill routines take it as
                ' an Integer and others as a string.
                remplirreglements(wnofse)
                ' Besides the invoice number, this pane also gets the grid and the value in column
                ' 2 of the selected row.
                rempliroperationsponctuelles(CStr(wnofse), Listefs, Listefs.Rows(Listefs.SelectedCells(0).RowIndex).Cells(2).Value)
                remplirnonrapproches(CStr(wnofse))
                remplirrejets(wnofse)
                remplirRapportDeReclamation(wnofse)
            End If
            Cursor = Cursors.Default
        End If
		Timer1.Enabled = False
	End Sub
	
	''' <summary>
	''' The argument is ignored. The only effect is to enable Command2.
	''' </summary>
	Private Sub PositionnerBoutons(ByRef bClickOnListe As Object)
		
        Command2.Enabled = True
		
	End Sub
	
	''' <summary>
	''' Adds up montantsup from type '05' returns that share identRsp but belong to other invoices,
	''' keeping only rows whose trimmed detlibelle equals the trimmed nomRegul. For example,
	''' matching rows of 12.50 and 3.00 return 15.50, and no match returns 0. It replaces the shared
	''' vbcartecps.rs and then closes and clears it, so a caller must not rely on that recordset
	''' afterwards.
	''' </summary>
	Function getMontantsRegul(ByVal nomRegul As String, ByVal identRsp As Integer, ByVal nofact As Long) As Double
		
		getMontantsRegul = 0
		
        vbcartecps.rs = accesbd32.bdd.OpenRecordset("Select * from retourpaiements where identrsp = " & identRsp & " And typeretour='05' and fsecreation <> " & nofact & " order by ident")
        If Not (vbcartecps.rs.EOF And vbcartecps.rs.BOF) Then
            While Not vbcartecps.rs.EOF
                If vbcartecps.rs.Fields("montantsup").Value <> 0 Then
                    If Trim(nomRegul) = Trim(accesbd32.videsinull(vbcartecps.rs.Fields("detlibelle"))) Then
                        getMontantsRegul = getMontantsRegul + vbcartecps.rs.Fields("montantsup").Value
                    End If
                End If
                vbcartecps.rs.MoveNext()
            End While
        End If
		
		vbcartecps.rs.Close()
		vbcartecps.rs = Nothing

    End Function
	
	''' <summary>
	''' Scans every retourpaiements row for the invoice in ident order. Amounts go into the ByRef
	''' totals and conditions into the ByRef flags. The return value is the sum of the normal and
	''' regulation amounts, and it stays 0 when the invoice has no return rows.
	''' </summary>
	Function montanttotalregle(ByVal nofact As Long, ByRef regleamo As Single, ByRef reglecomp As Single, ByRef reglesup As Single, ByRef reglealsace As Single, ByRef rejetamo As Boolean, ByRef rejetcomp As Boolean, ByRef differeamo As Boolean, ByRef differecomp As Boolean, ByRef regulAMO As Double, ByRef regulcomp As Double, ByRef ilyarspamo As Boolean, ByRef ilyarspcomp As Boolean, ByRef amcdest As String, ByRef anoamo As Boolean, ByRef anomalieamc As Boolean, ByRef mtSupRegul As Double) As Single

        Dim rs As DAO.Recordset
        Dim totalamo As Double
        Dim totalsup As Double
        Dim totalcomp As Double
        Dim totalalsace As Double
		
		montanttotalregle = 0
		
        rs = accesbd32.bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofact & " order by ident")
		
        ' All outputs are reset before the scan, so a caller's earlier values never leak into the
        ' result.
        regleamo = 0.0#
        reglecomp = 0.0#
        reglesup = 0.0#
        reglealsace = 0.0#
        rejetamo = False
        rejetcomp = False
        differeamo = False
        differecomp = False
        ilyarspamo = False
        ilyarspcomp = False
        anoamo = False
        anomalieamc = False
        regulAMO = 0.0#
        regulcomp = 0.0#
        amcdest = ""

        If Not (rs.EOF And rs.BOF) Then
            While Not rs.EOF
                ' Rows marked R, S, D or E only set the rejection or deferral flags, and none of
                ' their amounts are counted. R and S also mark that an AMO or complementary return
                ' exists.
                If accesbd32.videsinull(rs.Fields("retourtraite")) = "R" Or accesbd32.videsinull(rs.Fields("retourtraite")) = "S" Or accesbd32.videsinull(rs.Fields("retourtraite")) = "D" Or accesbd32.videsinull(rs.Fields("retourtraite")) = "E" Then

                    If rs.Fields("retourtraite").Value = "R" Then
                        rejetamo = True
                        ilyarspamo = True
                    End If
                    If rs.Fields("retourtraite").Value = "S" Then
                        rejetcomp = True
                        ilyarspcomp = True
                    End If
                    If rs.Fields("retourtraite").Value = "D" Then
                        differeamo = True
                    End If
                    If rs.Fields("retourtraite").Value = "E" Then
                        differecomp = True
                    End If
                Else
                    ' Type '05' rows are left out of the totals. Type '04' rows go into the
                    ' regulation totals, and any other type goes into the normal totals.
                    If rs.Fields("montantact").Value <> 0 AndAlso accesbd32.videsinull(rs.Fields("typeretour")) <> "05" Then
                        If accesbd32.videsinull(rs.Fields("typeretour")) = "04" Then
                            regulAMO = regulAMO + rs.Fields("montantact").Value
                            ilyarspamo = True
                        Else
                            If accesbd32.zerorsinull(rs.Fields("mtamodemande")) <> 0 Then
                                ' anoamo is raised when the AMO amount requested and the expense
                                ' differ once both are rounded through arrondi1_lib.
                                If arrondi1_lib(accesbd32.zerorsinull(rs.Fields("mtamodemande"))) <> arrondi1_lib(accesbd32.zerorsinull(rs.Fields("depense"))) Then
                                    anoamo = True
                                End If
                            End If
                            totalamo = totalamo + rs.Fields("montantact").Value
                            ilyarspamo = True
                        End If
                    End If
                    ' montantsup counts toward the AMO total only on rows with an empty
                    ' typeretour.
                    If rs.Fields("montantsup").Value <> 0 AndAlso accesbd32.videsinull(rs.Fields("typeretour")) = "" Then
                        totalamo = totalamo + rs.Fields("montantsup").Value
                        ilyarspamo = True
                    End If
                    If rs.Fields("mtcomp").Value <> 0 AndAlso accesbd32.videsinull(rs.Fields("typeretour")) <> "05" Then
                        If accesbd32.videsinull(rs.Fields("typeretour")) = "04" Then
                            regulcomp = regulcomp + rs.Fields("mtcomp").Value
                            ilyarspcomp = True
                            ' amcdest keeps the value from the last row that carried a
                            ' complementary amount.
                            amcdest = accesbd32.videsinull(rs.Fields("amcdest"))
                        Else
                            totalcomp = totalcomp + rs.Fields("mtcomp").Value
                            ilyarspcomp = True
                            amcdest = accesbd32.videsinull(rs.Fields("amcdest"))
                        End If
                    End If
                    If rs.Fields("mtalsace").Value <> 0 Then
                        totalalsace = totalalsace + rs.Fields("mtalsace").Value
                        ilyarspamo = True
                    End If
                End If
                rs.MoveNext()
            End While
            regleamo = totalamo
            reglecomp = totalcomp
            reglesup = totalsup
            reglealsace = totalalsace
            ' Example: totalamo 30, totalcomp 10, totalalsace 0 and regulAMO -5 give 35.
            montanttotalregle = totalamo + totalsup + totalcomp + totalalsace + regulcomp + regulAMO
        End If
		
		rs.Close()
		rs = Nothing

    End Function
	
	''' <summary>
	''' Opens the acts view only when the current row yields an invoice number above 0. A
	''' non-numeric number parses to 0 and is skipped here.
	''' </summary>
	Private Sub visufacture()
		Dim nofse As Long
		Dim jeviensdeerreur As Boolean
		If grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofse) = True Then
			If nofse > 0 Then
				jeviensdeerreur = False
                Strfse.VisualiserActes(CInt(nofse), jeviensdeerreur)
			End If
		End If
	End Sub
	
	''' <summary>
	''' Marks the invoice's current payment return as handled ("T") through the transmission
	''' interface, then closes it and schedules a grid reload through the timer.
	''' </summary>
	Private Sub forceramopayee(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim wnofse As Integer
		Dim nofse As Long
		
		If grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofse) = True Then
			wnofse = nofse
			Call interface_entree_Transmission.selectionRetourPaiement(CStr(wnofse), "", True)
            interface_entree_Transmission.setRetourCourantTraite("T", False)
            interface_entree_Transmission.fermerRetourPaiement()
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
	End Sub
	
	''' <summary>
	''' Follows exactly the same steps as forceramopayee.
	''' </summary>
	Private Sub forceramcpayee(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim wnofse As Integer
		Dim nofse As Long
		
		If grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofse) = True Then
			wnofse = nofse
			Call interface_entree_Transmission.selectionRetourPaiement(CStr(wnofse), "", True)
            interface_entree_Transmission.setRetourCourantTraite("T", False)
            interface_entree_Transmission.fermerRetourPaiement()
            bSelectChange = True
            Timer1.Enabled = False
            Timer1.Enabled = True
        End If
	End Sub
	
	''' <summary>
	''' Reads the invoice number from the text before the first "/" in column 1 and drops one
	''' trailing "T". Example: "1234T/2" gives "1234T", then 1234. The function returns False for an
	''' empty grid, no current row, no "/", or a "/" in the first position. Non-numeric text still
	''' returns True with the number set to 0.
	''' </summary>
	Private Function grilledonnefacture(ByVal listefsa As Fisigrille.Fisigrille, ByVal wrow As Integer, ByRef nofac As Long) As Boolean
        Dim nfac As String
        Dim wnotraitee As Integer
        grilledonnefacture = False
        If Not listefsa Is Nothing Then
            If listefsa.Rows.Count <> 0 And listefsa.ColumnCount <> 0 Then
                If wrow <> -1 Then
                    Dim wligne As String
                    wligne = Listefs.Rows(wrow).Cells(1).Value
                    wnotraitee = InStr(wligne, "/")
                    If wnotraitee > 1 Then
                        nfac = Mid(wligne, 1, wnotraitee - 1)
                        If Mid(nfac, Len(nfac), 1) = "T" Then
                            nfac = Mid(nfac, 1, Len(nfac) - 1)
                        End If
                        nofac = Val(nfac)
                        grilledonnefacture = True
                    End If
                End If
            End If
        End If
    End Function
	
	''' <summary>
	''' Marks every return row of the current invoice as "T". The recordset is opened as a dynaset
	''' so that Edit and Update are allowed. The grid is not reloaded here.
	''' </summary>
	Private Sub solderfacture()
		Dim rs As DAO.Recordset
		Dim nofse As Long
		
		If grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofse) Then
            rs = accesbd32.bdd.OpenRecordset("select * from retourpaiements where fsecreation = " & nofse & " order by ident", DAO.RecordsetTypeEnum.dbOpenDynaset)

            If Not (rs.EOF And rs.BOF) Then
                While Not rs.EOF

                    rs.Edit()
                    rs.Fields("retourtraite").Value = "T"
                    rs.Update()

                    rs.MoveNext()

                End While
            End If

            rs.Close()
            rs = Nothing

        End If
	End Sub

    Private Sub envoyerRapportReclamation(ByVal amo As Boolean, ByVal amc As Boolean)
        Dim nofse As Long
        Dim wnofse As Integer
        If grilledonnefacture(Listefs, Listefs.CurrentCell.RowIndex, nofse) Then
            wnofse = nofse
            Dim retour As String
            Dim longueur As Integer
            ' The buffer is pre-filled to 256 characters. GetPrivateProfileString returns the
            ' number of characters it copied, and Left uses that count to cut the value from the
            ' padding.
            retour = New String(" "c, 256)
            ' The INI section name is "0" followed by fields 8 and 9 of the current situcps entry.
            Dim nomPraticien As String = "0" + (situcps(situec).Fields(8) & situcps(situec).Fields(9))
            longueur = GetPrivateProfileString(nomPraticien, "telephone", "", retour, 255, "fisisv32.ini")

            Dim telephone As String
            telephone = Trim(Strings.Left(retour, longueur))

            longueur = GetPrivateProfileString(nomPraticien, "mail", "", retour, 255, "fisisv32.ini")
            ' The report goes ahead only if the mail has at least 3 characters or the telephone
            ' has at least 4.
            If Trim(Strings.Left(retour, longueur)).Length < 3 And telephone.Length < 4 Then
                MessageBox.Show("Adresse Mail ou Téléphone Invalides, vous devez renseigner une de ces Informations" & vbCrLf & "Pour Renseigner ces Informations, Allez dans Fichier/Praticiens")
                Exit Sub
            End If

            If amo Then
                ' Uses the status that rapportDeReclamationDisponible stored. When the invoice is
                ' under single management and the AMO status is Succes, the AMC status is sent for
                ' the AMO report instead.
                Dim typeErreur As RapportDeReclamation.typeErreurPourReclamation = typeErreurAmo
                If RapportDeReclamation.estGestionUnique(wnofse) AndAlso typeErreur = RapportDeReclamation.typeErreurPourReclamation.Succes Then
                    typeErreur = typeErreurAmc
                End If
                interface_entree_Transmission.lancerRapportDeReclamation(wnofse, True, typeErreur)
            End If

            If amc Then
                interface_entree_Transmission.lancerRapportDeReclamation(wnofse, False, typeErreurAmc)
            End If

        End If
    End Sub
	
	Private Sub envoyerRapportReclamationAMOetAMC(Byval sender As Object, Byval e as System.EventArgs)
		envoyerRapportReclamation(True, True)
	End Sub
	
	Private Sub envoyerRapportReclamationAMO(Byval sender As Object, Byval e as System.EventArgs)
		envoyerRapportReclamation(True, False)
	End Sub
	
	Private Sub envoyerRapportReclamationAMC(Byval sender As Object, Byval e as System.EventArgs)
		envoyerRapportReclamation(False, True)
	End Sub


    ''' <summary>
    ''' Resets both statuses to Succes, then sets them from the amounts due in paiements compared
    ''' with the amounts montanttotalregle finds settled. It reads the stockage_DES row whose
    ''' SDES_CODE matches the invoice.
    ''' </summary>
    Private Sub rapportDeReclamationDisponible(ByVal noFact As Integer)
        typeErreurAmo = RapportDeReclamation.typeErreurPourReclamation.Succes
        typeErreurAmc = RapportDeReclamation.typeErreurPourReclamation.Succes
        Dim rs As DAO.Recordset
        rs = accesbd32.bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & noFact & "", DAO.RecordsetTypeEnum.dbOpenSnapshot)

        Dim rrs As DAO.Recordset
        Dim req As String = ""
        req = "select montanttotal, montantdu, typetierspayant from paiements where nofse=" & VB6.Format(rs.Fields("SDES_CODE").Value, "########0") & " order by nofse"
        rrs = accesbd32.bdd.OpenRecordset(req)
        Dim total As Double
        Dim mtAMO As Double
        Dim mtAMC As Double

        If Not (rrs.EOF And rrs.BOF) Then
            total = 0
            mtAMO = 0
            mtAMC = 0
            While Not rrs.EOF
                total = total + rrs.Fields("montanttotal").Value
                If videsinull(rrs.Fields("typetierspayant")) = "CPAM" Then
                    ' This is an assignment, not a sum, so the last CPAM row's montantdu wins. The
                    ' same holds for COMP rows below.
                    mtAMO = rrs.Fields("montantdu").Value
                End If
                If videsinull(rrs.Fields("typetierspayant")) = "COMP" Then
                    mtAMC = rrs.Fields("montantdu").Value
                End If
                rrs.MoveNext()
            End While

        End If
        rrs.Close()

        Dim rejetamo As Boolean
        Dim rejetcomp As Boolean
        Dim differeamo As Boolean
        Dim differecomp As Boolean
        Dim ilyarspamo As Boolean
        Dim ilyarspcomp As Boolean
        Dim regleamo As Single
        Dim reglecomp As Single
        Dim reglesup As Single
        Dim reglealsace As Single
        Dim anoamo As Boolean
        Dim anomalieamc As Boolean
        Dim regulAMO As Single
        Dim regulcomp As Single
        Dim amcdest As String = ""
        Dim mtDu As Double = mtAMC + mtAMO

        Dim mtRegle As Single = montanttotalregle(rs.Fields("SDES_CODE").Value, regleamo, reglecomp, reglesup, reglealsace, rejetamo, rejetcomp, differeamo, differecomp, regulAMO, regulcomp, ilyarspamo, ilyarspcomp, amcdest, anoamo, anomalieamc, 0)
        ' The difference is compared in Single precision. Example: 20 due to AMO plus 10 to AMC
        ' against 30 settled gives 0, so both statuses stay Succes.
        If CSng(mtDu - mtRegle) = 0 Then
            rs.Close()
            Return
        End If
        'différentiel anormal
        'RAPPEL erreur anormale
        If rejetamo Then
            typeErreurAmo = RapportDeReclamation.typeErreurPourReclamation.Rejete
        End If
        If rejetcomp Then
            typeErreurAmc = RapportDeReclamation.typeErreurPourReclamation.Rejete
        End If

        ' When there is no rejection, nothing settled against a positive amount due means EnCours.
        ' A partial payment, or an AMO anomaly, means EnAnomalie. Example: 20 due and 15 settled
        ' gives EnAnomalie.
        If Not rejetamo Then
            If regleamo = 0 And mtAMO > 0 Then
                typeErreurAmo = RapportDeReclamation.typeErreurPourReclamation.EnCours
            ElseIf (mtAMO - regleamo > 0) Or anoamo Then
                typeErreurAmo = RapportDeReclamation.typeErreurPourReclamation.EnAnomalie
            End If
        End If

        If Not rejetcomp Then
            If reglecomp = 0 And mtAMC > 0 Then
                typeErreurAmc = RapportDeReclamation.typeErreurPourReclamation.EnCours
            ElseIf (mtAMC - reglecomp > 0) Then
                typeErreurAmc = RapportDeReclamation.typeErreurPourReclamation.EnAnomalie
            End If
        End If

        ' If the request date is valid and no more days have passed than
        ' delaiMinimalPourReclamation, an EnCours status becomes Succes. Example: with a 30-day
        ' minimum and a request 10 days old, no claim is offered yet.
        Dim now = DateAndTime.Now
        If IsDate(videsinull(rs.Fields("SDES_DATE_DEMANDE"))) Then
            Dim delai = DateDiff(DateInterval.Day, rs.Fields("SDES_DATE_DEMANDE").Value, now)
            If RapportDeReclamation.delaiMinimalPourReclamation() >= delai Then
                If typeErreurAmo = RapportDeReclamation.typeErreurPourReclamation.EnCours Then typeErreurAmo = RapportDeReclamation.typeErreurPourReclamation.Succes
                If typeErreurAmc = RapportDeReclamation.typeErreurPourReclamation.EnCours Then typeErreurAmc = RapportDeReclamation.typeErreurPourReclamation.Succes
            End If
        End If
        rs.Close()
    End Sub
End Class
