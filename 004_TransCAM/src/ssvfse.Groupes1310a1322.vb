' Appends three kinds of records (types 1310, 1321 and 1322) to the shared fsessv array, reading
' the Vitale card data in VITALE, the invoice state in facfse and controls on Formsoin. Each
' function first takes a new slot index from ajouteindfsessv into the shared indfsessv, sizes
' Fields, sets FieldsCount and Type, then fills the fields. mef_1310 temporarily copies the form's
' regime, caisse and centre over the card values, builds its record, then puts the card values
' back. Because of Option Compare Text, every string comparison here ignores case.
Option Compare Text
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Partial Module ssvfse
	
    ''' <summary>
    ''' Returns -1 when benec is 0 and 1 otherwise, boxed in an Object.
    ''' </summary>
    Public Function mef_1310() As Object
        Dim modifflag As Boolean
        Dim car10 As String
        Dim cgcsv As String
        Dim cr10csv As String
        car10 = ""
        cgcsv = ""
        cr10csv = ""
		
        ' ReDim Fields(4) gives indexes 0 to 4, which matches FieldsCount 5.
        indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(4)
		fsessv(indfsessv).FieldsCount = 5
		fsessv(indfsessv).Type = 1310
		
		' When SMG applies, the five fields get fixed values. The function only stops here when
		' benec is not 0.
		If Formsoin.CheckSMG.CheckState = System.Windows.Forms.CheckState.Checked And facfse.ident.SMGfse = "O" Then
            fsessv(indfsessv).Fields(0) = "08"
			fsessv(indfsessv).Fields(1) = "835"
			fsessv(indfsessv).Fields(2) = "0300"
			fsessv(indfsessv).Fields(3) = "835"
			fsessv(indfsessv).Fields(4) = "000"
            ' With benec 0 the result is set but execution continues, so the general path below
            ' overwrites these fixed fields.
            If benec = 0 Then
                mef_1310 = -1
            Else
                mef_1310 = CShort(1)
                Exit Function
            End If
		End If
		
		' With Option Strict Off, And is bitwise here: Booleans become -1, so the test passes when
		' the checkbox is not Unchecked and both other conditions hold. The codes are zero-padded
		' before comparing, so "1" and "01" count as equal.
		If Formsoin.Check1(1).CheckState And facfse.ident.fsevalid <> "O" And Not Formsoin.mdfse(4).Checked Then
			If VB6.Format(Formsoin.regacc.Text, "00") <> VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") Or VB6.Format(Formsoin.caisseacc.Text, "000") <> VB6.Format(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), "000") Or VB6.Format(Formsoin.centacc.Text, "0000") <> VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "0000") Then
				modifflag = True
                ' The card values are saved so they can be restored once the record is built.
                car10 = VITALE.assure.Fields(VITALE_CODE_REGIME)
                cgcsv = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
                cr10csv = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
				VITALE.assure.Fields(VITALE_CODE_REGIME) = VB6.Format(Formsoin.regacc.Text, "00")
				VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = VB6.Format(Formsoin.caisseacc.Text, "000")
				VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = VB6.Format(Formsoin.centacc.Text, "0000")
				chorgadest(False)
			End If
		End If
		
		' If the block above has already copied the form values, they now compare equal and
		' nothing happens, so the saved originals are kept. This block acts alone when fsevalid is
		' "O".
		If Formsoin.Check1(1).CheckState And Not Formsoin.mdfse(4).Checked Then
			If VB6.Format(Formsoin.regacc.Text, "00") <> VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") Or VB6.Format(Formsoin.caisseacc.Text, "000") <> VB6.Format(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), "000") Or VB6.Format(Formsoin.centacc.Text, "0000") <> VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "0000") Then
				modifflag = True
                car10 = VITALE.assure.Fields(VITALE_CODE_REGIME)
                cgcsv = VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE)
                cr10csv = VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)
				VITALE.assure.Fields(VITALE_CODE_REGIME) = VB6.Format(Formsoin.regacc.Text, "00")
				VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = VB6.Format(Formsoin.caisseacc.Text, "000")
				VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = VB6.Format(Formsoin.centacc.Text, "0000")
				
				' chorgadest is called only when regime and caisse are neither blank nor all
				' zeros.
				If VITALE.assure.Fields(VITALE_CODE_REGIME) <> "00" And VITALE.assure.Fields(VITALE_CODE_REGIME) <> "" And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) <> "000" And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) <> "" Then
					chorgadest(False)
				End If
			End If
		End If
		
		fsessv(indfsessv).Fields(0) = VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00")
		fsessv(indfsessv).Fields(1) = VB6.Format(VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE), "000")
		
		' Centre examples: "1234" gives "1234"; "12" with regime "03" gives "0120" (zero
		' appended); "12" with any other regime gives "0012" (zero prepended).
		If IsNumeric(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) Then
			If Val(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE)) > 999 Then
				fsessv(indfsessv).Fields(2) = VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "0000")
			ElseIf VB6.Format(VITALE.assure.Fields(VITALE_CODE_REGIME), "00") = "03" Then 
				fsessv(indfsessv).Fields(2) = VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "000") & "0"
			Else
				fsessv(indfsessv).Fields(2) = "0" & VB6.Format(VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE), "000")
			End If
		Else
			' A centre that is not numeric, including an empty one, gives "0000".
			fsessv(indfsessv).Fields(2) = "0000"
		End If
		
		' These are read while the card still holds any form override, after any chorgadest call
		' above.
		fsessv(indfsessv).Fields(3) = VITALE.orgadest
		fsessv(indfsessv).Fields(4) = VITALE.centreinfo
		
		' Restoring the values keeps the form override limited to this record.
		If modifflag Then
            VITALE.assure.Fields(VITALE_CODE_REGIME) = car10
            VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = cgcsv
            VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = cr10csv
		End If
		
        If benec = 0 Then
            mef_1310 = -1
        Else
            mef_1310 = CShort(1)
        End If
	End Function
	
	''' <summary>
	''' The result is set to 1 at the start and is never changed, so every path returns 1.
	''' </summary>
	Public Function mef_1321() As Short
        Dim i As Short
        mef_1321 = 1
        i = 1
        indfsessv = ajouteindfsessv(indfsessv)
        ' Thirteen fields, indexes 0 to 12.
        ReDim fsessv(indfsessv).Fields(12)
        fsessv(indfsessv).FieldsCount = 13
        fsessv(indfsessv).Type = 1321
        ' For CMU, a zero or blank contract type is written back into facfse as 89, so later
        ' readers also see 89.
        If facfse.ident.TopCmu Then
            If IsNumeric(facfse.ident.cc.typecontrat) Then
                If facfse.ident.cc.typecontrat = 0 Then
                    facfse.ident.cc.typecontrat = 89
                End If
            Else
                If Trim(facfse.ident.cc.typecontrat) = "" Then
                    facfse.ident.cc.typecontrat = 89
                End If
            End If
        End If
        fsessv(indfsessv).Fields(0) = VB6.Format(facfse.ident.cc.typecontrat, "00")
        ' Formatting a blank value gives a blank string, which is replaced by "00".
        If Trim(fsessv(indfsessv).Fields(0)) = "" Then
            fsessv(indfsessv).Fields(0) = "00"
        End If
        ' The value is padded with spaces or cut to exactly 8 characters, so "ab12" becomes "AB12
        ' ".
        fsessv(indfsessv).Fields(2) = Microsoft.VisualBasic.Left(UCase(facfse.ident.cc.noadherent) & Space(8), 8)
        ' The 16-character limit applies only when the module is "4". Otherwise the reference is
        ' copied at full length.
        If facfse.ident.STSidentModule = "4" Then
            fsessv(indfsessv).Fields(3) = Left(facfse.ident.cc.referencejustif, 16)
        Else
            fsessv(indfsessv).Fields(3) = facfse.ident.cc.referencejustif
        End If
        ' This replaces piecejustif in facfse itself, not just in this record.
        If facfse.ident.avecAdrMutuelle = True Then
            facfse.ident.cc.piecejustif = ADR_AMC_PieceJustif

        End If
        fsessv(indfsessv).Fields(4) = facfse.ident.cc.piecejustif

        ' Field 4 is built by concatenation: piecejustif "2", nonaccordAMO "0", tpcomp "O" and
        ' dressfse unchecked give "20T1".
        fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & facfse.ident.cc.nonaccordAMO
        If facfse.ident.tpcomp = "O" Then
            fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "T"
        Else
            fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "H" 'il n'y a pas de TP
        End If
        If Formsoin.dressfse.CheckState = CheckState.Checked Then
            fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "6"  'GROUPE SANGUIN
        Else
            ' Both branches append "1", so the DRE box does not change the value. Only dressfse
            ' gives "6".
            If Formsoin.DRE.CheckState = CheckState.Checked Then
                fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "1" 'DRE demandée
            Else
                fsessv(indfsessv).Fields(4) = fsessv(indfsessv).Fields(4) & "1" 'DRE non demandée

            End If

        End If

        fsessv(indfsessv).Fields(1) = UCase(nocontratcomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMC))

        ' The contract number becomes nine spaces followed by "M" (ten characters).
        If (facfse.ident.TopCmu And facfse.ident.cc.modegestion <> 2) Or (facfse.ident.cc.modegestion <> 2 And facfse.ident.patientmedecinreferent) Or (facfse.ident.tpcoordonne) Then
            fsessv(indfsessv).Fields(1) = "         M"
        End If

        If nocontratcomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE), date_de_reference_AMC) = NO_CONTRAT_AME And Formsoin.CASAME.CheckState = CheckState.Unchecked And facfse.ident.cc.modegestion = 1 Then
            'BACKLOG-19056 OR BACKLOG-19057
        End If
        ' GetPrivateProfileInt returns the default 0 when the key is missing. In mode 2, any
        ' non-zero value gives "99" here.
        If facfse.ident.TopCmu And (Mutuelles.choixcmusortant = False) Then
            If facfse.ident.cc.modegestion = 2 Then
                If GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 0 Then
                    fsessv(indfsessv).Fields(0) = "89"
                Else
                    fsessv(indfsessv).Fields(0) = "99"
                End If
            Else
                fsessv(indfsessv).Fields(0) = "89"
            End If
        End If

        ' This applies even without CMU, but only when the value is exactly 1. For example, with
        ' the option set to 2, a non-CMU contract in mode 2 keeps its type.
        If (GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1) And (facfse.ident.cc.modegestion = 2) Then
            fsessv(indfsessv).Fields(0) = "99"
        End If

        ' Reading types 1 and 2 fill the fields from facfse. Any other type takes the branch
        ' below.
        If VITALE_TYPE_LECTURE = 2 Or VITALE_TYPE_LECTURE = 1 Then
            fsessv(indfsessv).Fields(5) = Trim(facfse.ident.cc.contratEDI)

            fsessv(indfsessv).Fields(6) = "99" 'ORGANISME DESTINATAIRE = vide
            ' Routing, domain and host are left empty in mode 1, for a referring-doctor patient
            ' outside mode 2, or for coordinated third-party payment.
            If (facfse.ident.cc.modegestion = 1) Or (facfse.ident.patientmedecinreferent And facfse.ident.cc.modegestion <> 2) Or (facfse.ident.tpcoordonne) Then ' BACKLOG-19056 OR BACKLOG-19057
                'BACKLOG-19056 : 
                ' la CMU sur railleur est renseignée da,s les tables mais on n'en a pas besoin lorsque le patient est non solvable avec ODF (modes 2 et 3) ou en transfert de créance (modes >= 4 et <= 6).
                fsessv(indfsessv).Fields(7) = ""
                fsessv(indfsessv).Fields(8) = ""
                fsessv(indfsessv).Fields(10) = ""
            Else
                fsessv(indfsessv).Fields(7) = facfse.ident.cc.routage
                fsessv(indfsessv).Fields(8) = Trim(facfse.ident.cc.domaine)
                fsessv(indfsessv).Fields(10) = facfse.ident.cc.hote 'BACKLOG-35639
            End If

            If facfse.ident.tpcoordonne Then
                fsessv(indfsessv).Fields(9) = "62"
            Else
                fsessv(indfsessv).Fields(9) = Trim(facfse.ident.cc.indictrt)
            End If


            ' A leading vbNullChar marks a buffer that was never filled. Here a filled identifier
            ' is copied without padding, unlike in the other branch.
            If Trim(facfse.ident.cc.identifiantassureAMC) = "" Or Left(facfse.ident.cc.identifiantassureAMC, 1) = vbNullChar Then
                fsessv(indfsessv).Fields(11) = ""
            Else
                fsessv(indfsessv).Fields(11) = facfse.ident.cc.identifiantassureAMC
            End If
            ' For coordinated third-party payment, the adherent number and the AMC identifier are
            ' blanked as well.
            If facfse.ident.tpcoordonne Then
                fsessv(indfsessv).Fields(2) = ""
                fsessv(indfsessv).Fields(11) = ""

            End If
            fsessv(indfsessv).Fields(12) = ""
        Else
            ' With a card present, the adherent number comes from numeroadherentmutuelle and
            ' fields 3 to 5 are cleared.
            If vbcartevitale.vitpresente Then
                fsessv(indfsessv).Fields(2) = Left(UCase(numeroadherentmutuelle) & Space(8), 8)
                fsessv(indfsessv).Fields(3) = ""
                fsessv(indfsessv).Fields(4) = ""
                fsessv(indfsessv).Fields(5) = ""
                fsessv(indfsessv).Fields(6) = "99"
                fsessv(indfsessv).Fields(7) = facfse.ident.cc.routage
                fsessv(indfsessv).Fields(8) = Trim(facfse.ident.cc.domaine)
                fsessv(indfsessv).Fields(9) = Trim(facfse.ident.cc.indictrt)
                fsessv(indfsessv).Fields(10) = facfse.ident.cc.hote 'BACKLOG-35639
                If Trim(facfse.ident.cc.identifiantassureAMC) = "" Or Left(facfse.ident.cc.identifiantassureAMC, 1) = vbNullChar Then
                    fsessv(indfsessv).Fields(11) = ""
                Else
                    ' The identifier is right-aligned with zeros to 15 characters: "12345" gives
                    ' "000000000012345". A longer value keeps its last 15 characters.
                    fsessv(indfsessv).Fields(11) = Microsoft.VisualBasic.Right("000000000000000" & Trim(facfse.ident.cc.identifiantassureAMC), 15)
                End If
                fsessv(indfsessv).Fields(12) = ""
            Else
                ' Without a card, fields 2 to 4 keep the values set above.
                fsessv(indfsessv).Fields(5) = ""
                fsessv(indfsessv).Fields(6) = "99" 'ORGANISME DESTINATAIRE = vide
                fsessv(indfsessv).Fields(7) = facfse.ident.cc.routage
                fsessv(indfsessv).Fields(8) = Trim(facfse.ident.cc.domaine)
                fsessv(indfsessv).Fields(9) = Trim(facfse.ident.cc.indictrt)
                'BACKLOG - 35639 : 01/2024
                fsessv(indfsessv).Fields(10) = Trim(facfse.ident.cc.hote)
                If Trim(facfse.ident.cc.identifiantassureAMC) = "" Or Left(facfse.ident.cc.identifiantassureAMC, 1) = vbNullChar Then
                    fsessv(indfsessv).Fields(11) = ""
                Else
                    ' The identifier is left-aligned and padded with spaces to 15 characters. A
                    ' longer value keeps its first 15 characters.
                    fsessv(indfsessv).Fields(11) = Left(Trim(facfse.ident.cc.identifiantassureAMC) & Space(15), 15)
                End If
                fsessv(indfsessv).Fields(12) = ""
            End If
            mef_1321 = 1
            Exit Function
        End If
    End Function
	
	''' <summary>
	''' Writes a single field and returns Short 1 inside an Object, because the function has no
	''' declared type.
	''' </summary>
	Public Function mef_1322()
		
		indfsessv = ajouteindfsessv(indfsessv)
		ReDim fsessv(indfsessv).Fields(0)
		fsessv(indfsessv).FieldsCount = 1
		
		
		fsessv(indfsessv).Type = 1322
		' Because of Option Compare Text, "topr" in any case also gives "R". Any other text gives
		' "M".
		If Formsoin.TopM.Text = "TOPR" Then
			fsessv(indfsessv).Fields(0) = "R"
		Else
			fsessv(indfsessv).Fields(0) = "M"
		End If
		
		mef_1322 = CShort(1)
	End Function
End Module
