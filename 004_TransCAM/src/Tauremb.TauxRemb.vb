' Computes the reimbursement rate (taux) and its justification code (codjustif) for one billed
' service, returning 1 on success or a negative error code. Inputs are validated first, the
' service code is looked up in the prestations table, then rech_date_AMO, tauxassurance and
' tauxindiv run in that order, each able to settle the result early. For prescriptions ("R")
' tauxprescrip runs, and for "A"/"H" on allowed specialties tauxauxphar runs; the highest
' candidate rate is then kept with its code. The module fields carry the regime and covering code
' between these calls. Option Compare Text makes every string test here case-insensitive.
Option Compare Text

Imports TransCAM
Namespace Global.TalroTia
Partial Module Tauremb
    ''' <summary>
    ''' Holds the prestations lookup only while its existence is checked; it is closed and set to
    ''' Nothing before the rate calculation.
    ''' </summary>
    Public snapspec As DAO.Recordset
    ''' <summary>
    ''' Result of the most recent sub-call; any negative value is returned unchanged as the function
    ''' result.
    ''' </summary>
    Public res As Short
    Public wregimpat As Short
    Public wcodcouv As String

    ''' <summary>
    ''' The outputs are taux and codjustif. codjustif is also read as an input: a caller value of 7
    ''' or 999 forces 100%, and any other value is kept in codcomspec for the paper FSE case at the
    ''' end.
    ''' </summary>
    Public Function tauxremb(ByRef regimepatient As Short, ByRef typresc As String, ByRef specia As Object, ByRef remcc As Object, ByRef remald As Object, ByRef remacc As Object, _
                             ByRef remdatexec As Object, ByRef remdatnai As Object, ByRef remdatpresc As Object, _
                             ByRef datfac As Object, ByRef remdatderprest As Object, ByRef acteisole As Object, _
                             ByRef prestaremb As Object, ByRef remcoeffk As Object, ByRef rembudget As Object, _
                             ByRef remactexo As Object, ByRef remtraitexo As Object, ByRef remtrentej As Object, _
                             ByRef taux As Short, ByRef tauxcom As Object, ByRef codjustif As Short) As Short
        Dim requete As String
        Dim taux2 As Short
        Dim taux3 As Short
        Dim taux4 As Short
        Dim codres As Short
        Dim codind As Short
        Dim codass As Short
        Dim codcom As Short
        Dim codcomspec As Short
        Dim codclimesu As Short
        Dim datecmu As Date
        wregimpat = regimepatient
        wcodcouv = remcc   'alim de la var global
        ' Empty ALD or accident flags default to "N"; because they are ByRef, the caller's
        ' variables change too.
        If remald = "" Then remald = "N"
        If remacc = "" Then remacc = "N"

        If Not IsNumeric(wregimpat) Then
            tauxremb = -4
            Exit Function
        End If
        ' Accepted regimes are 1 to 99; anything else returns -4.
        If wregimpat = 0 Or wregimpat > 99 Then
            tauxremb = -4
            Exit Function
        End If
        ' "D" and "B" pass this check but return -2 at the later Select unless an earlier rule has
        ' already set the rate.
        If typresc <> "A" And typresc <> "R" And typresc <> "H" And typresc <> "D" And typresc <> "B" Then
            tauxremb = -2
            Exit Function
        End If
        If Not IsNumeric(specia) Then
            tauxremb = -6
            Exit Function
        End If
        ' Accepted specialties are 1 to 80; anything else returns -6.
        If specia = 0 Or specia > 80 Then
            tauxremb = -6
            Exit Function
        End If

        ' Doubling single quotes keeps a code such as O'X inside the SQL literal as O''X.
        requete = " select * from prestations where code = '" & Replace(Trim(prestaremb), "'", "''") & "'"
        snapspec = accesbd32.bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' BOF and EOF together mean no row: the code is not a known service, so -9 is returned
        ' with rate 0.
        If snapspec.EOF And snapspec.BOF Then
            'ce n'est pas une specialite
            taux = 0
            codjustif = 0
            tauxremb = -9
            snapspec.Close()
            snapspec = Nothing
            Exit Function
        End If
        ' No field of the row is read; only its existence matters.
        snapspec.MoveFirst()

        snapspec.Close()
        snapspec = Nothing
        taux = 0            'valeur par defaut
        codres = 0          'valeur par defaut
        taux3 = 0           'valeur par defaut
        taux2 = 0           'valeur par defaut
        taux4 = 0           'valeur par defaut
        tauxremb = 0        'valeur par defaut (retour normal)

        res = rech_date_AMO(remdatexec, remdatpresc, datfac, typresc, specia, acteisole, remdatderprest, datecmu, regimepatient)
        ' res contient le resultat de l appel a la fonction
        If res < 0 Then
            tauxremb = res
            Exit Function
        End If
        'on efface le code du couvreur communique
        wcodcouv = ""
        res = tauxassurance(wregimpat, typresc, wcodcouv, remald, remacc, datecmu, remdatnai, remtrentej, prestaremb, remcoeffk, rembudget, remactexo, remtraitexo, taux2, taux3, taux4, codind, codass, codcom)

        If res < 0 Then
            tauxremb = res
            Exit Function
        End If
        ' A 100% rate from tauxassurance settles the result at once with codind as justification.
        If taux2 = 100 Then
            taux = taux2
            codjustif = codind
            tauxremb = 1
            Exit Function
        End If
        res = tauxindiv(regimepatient, typresc, remcc, remald, remacc, datecmu, prestaremb, specia, codres, tauxcom, codclimesu)
        If res < 0 Then
            tauxremb = res
            Exit Function
        End If
        ' codres of -1 from tauxindiv means a rate of 0, justified by codclimesu.
        If codres = -1 Then
            taux = 0
            codjustif = codclimesu
            tauxremb = 1
            Exit Function
        End If
        If Trim(prestaremb) = "HN" Or Trim(prestaremb) = "PHN" Then
            taux = 0
            codjustif = codclimesu
            tauxremb = 1
            Exit Function
        End If
        If codjustif = 7 Then
            taux = 100
            tauxremb = 1
            Exit Function
        End If
        If Trim(prestaremb) = "PAV" Then
            taux = 0
            codjustif = codclimesu
            tauxremb = 1
            Exit Function
        End If
        ' codres 100 ends here only when neither the matfse nor the acctfse flag is "O"; otherwise
        ' it goes on to the comparison below.
        If codres = 100 And Strfse.facfse.ident.matfse <> "O" And Strfse.facfse.ident.acctfse <> "O" Then
            taux = codres
            codjustif = codclimesu
            tauxremb = 1
            Exit Function
        End If
        'ajout du code 999 cad du ALD dans CCAM
        If codjustif = 999 Then
            taux = 100
            tauxremb = 1
            Exit Function
        End If

        Select Case typresc

            Case "R"
                res = tauxprescrip(wregimpat, typresc, wcodcouv, remald, remacc, datecmu, remdatnai, remtrentej, prestaremb, remcoeffk, rembudget, remactexo, remtraitexo, taux2, taux3, taux4, codind, codass, codcom)
                If res < 0 Then
                    tauxremb = res
                    Exit Function
                End If

            Case "A", "H"
                ' Only specialties 24, 26, 27, 28, 29 and 50 are priced for "A"/"H"; any other
                ' returns -6.
                Select Case specia
                    Case 24, 26, 27, 28, 29, 50
                        res = tauxauxphar(wregimpat, typresc, wcodcouv, remacc, datecmu, remdatnai, prestaremb, rembudget, remactexo, remtraitexo, remtrentej, taux2, taux3, taux4, codind, codass, codcom)
                        If res < 0 Then
                            tauxremb = res
                            Exit Function
                        End If
                    Case Else
                        tauxremb = -6
                        Exit Function
                End Select

            Case Else
                tauxremb = -2
                Exit Function

        End Select
        'Dans le cas des Urgences (C) ou Cs et spécialité 1, 22 ou 23, TM devient 100% si non bénéf MT
        If specia = 1 Or specia = 22 Or specia = 23 Then
            If wregimpat = 4 Then
                If Formsoin.Check3.CheckState = System.Windows.Forms.CheckState.Checked Then
                    ' An existing insurance justification is kept; only when codass is 0 does the
                    ' 100% rate with code 6 apply.
                    If codass = 0 Then
                        codass = 6
                        taux3 = 100
                    End If
                End If
            End If
        End If
        ' get the max of percent and suggest it to be sure to get
        ' the reason for 100% percent sometimes
        codcomspec = codjustif
        taux = codres
        codjustif = codclimesu

        ' Candidates are compared in order codres, taux2, taux3, taux4. Example: codres 70 and
        ' taux2 70 with matfse "O" gives 70 with codind; then taux3 90 gives 90 with codass. taux3
        ' must be strictly higher to win.
        If taux2 > taux Or (taux2 = taux And (Strfse.facfse.ident.matfse = "O" Or Strfse.facfse.ident.acctfse = "O")) Then
            taux = taux2
            codjustif = codind
        End If
        If taux3 > taux Then
            taux = taux3
            codjustif = codass
        End If
        ' taux4 wins a tie only for an unvalidated FSE that is not marked sans Vitale, and not
        ' when mdfse(2) is checked while no Vitale card is present.
        If taux4 > taux Or (taux4 = taux And Strfse.facfse.ident.fsevalid <> "O" And Strfse.facfse.ident.fsesansvitale = False And Not (Formsoin.mdfse(2).Checked And Not vbcartevitale.vitpresente)) Then
            taux = taux4
            If Strfse.facfse.ident.fsevalid <> "O" Then         'SI FSE PAPIER TAUX4>=TAUX
                'cas du fse papier avec taux4>taux comme pour fse servis en TP
                If Strfse.facfse.ident.fsesansvitale = True Then
                Else
                    ' With no codcom and codcomspec in the listed set, the caller's code is reused
                    ' and may raise the rate. Example: codcomspec 9 sets taux to 80; codcomspec 3
                    ' sets it to 100.
                    If codcom = 0 And (codcomspec = 1 Or codcomspec = 3 Or (codcomspec = 4 And remald = "O") Or codcomspec = 5 Or codcomspec = 6 Or codcomspec = 7 Or codcomspec = 9) Then
                        codjustif = codcomspec
                        If codjustif = 4 And remald = "O" Or codjustif = 3 Or codjustif = 1 Or codjustif = 5 Or codcomspec = 6 Or codjustif = 7 Then taux = 100
                        If codjustif = 9 Then taux = 80
                    Else
                        codjustif = codcom
                    End If
                End If
            Else
                codjustif = codcom
            End If

        End If
        ' Reaching here means a rate was chosen without error.
        tauxremb = 1
    End Function


End Module
End Namespace
