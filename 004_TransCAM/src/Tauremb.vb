' Computes reimbursement rates and justification codes for care and pharmacy claims from DAO rate
' tables and the FSE flags in facfse and ssvfse. Lookups go through module-level recordsets shared
' between calls, so one lookup must finish with a recordset before another reuses it. tauxauxphar
' applies its rate sources in a fixed order: first the maternity or accident insurance rate, then
' either the exemption rate or the long-term rate, and finally the theoretical rate. Several of
' these steps return early once a full 100% rate is found. Option Compare Text makes the "O" flag
' tests and the Select Case code matches case-insensitive, so "o" or "ph4" also match.
Option Compare Text
Imports DAO
Partial Module Tauremb
    ''' <summary>
    ''' Threshold for regime 3: a claim whose AMO reference date is on or after this date uses
    ''' traitt5, traitt6 and traitt7, the same functions as other regimes. An earlier date uses
    ''' traitt35, traitt36 and traitt37 instead.
    ''' </summary>
    Public datealignementampi As Date
    Public tauxmanuelreg7 As Single

    'DEClaration des variables


    Public snapcouv As Recordset
    Public snapremb As Recordset
    Public snapbase7 As Recordset
    Public snapbase37 As Recordset
    ''' <summary>
    ''' Holds the tauremb1 rows that selectt81 reads; selectt81 closes it and sets it to Nothing on
    ''' each exit path.
    ''' </summary>
    Public snapncf As Recordset
    Public snapspe As Recordset '(V19B)
    ''' <summary>
    ''' Holds the prestations row looked up by selectt81, which also closes it and sets it to
    ''' Nothing before returning.
    ''' </summary>
    Public snapspec As Recordset
    Public snapRATP As Recordset
    Public res As Short ' controle cohérence code couverture
    Public wregimpat As Short
    Public wcodcouv As String


    ''' <summary>
    ''' Ignores t32tregimpat and always passes 3 as the first argument to traittgen. The other
    ''' arguments are passed through by reference, so the rate and justification that traittgen
    ''' writes reach the caller.
    ''' </summary>
    Public Function traitt32ter(ByRef t32tregimpat As Object, _
                                  ByRef t32typs As Object, _
                                  ByRef t32tcc As Object, _
                                  ByRef t32tald As Object, _
                                  ByRef t32tacc As Object, _
                                  ByRef t32tdate As Object, _
                                  ByRef t32tpresta As Object, _
                                  ByRef t32tspecia As Object, _
                                  ByRef tauxt32ter As Object, _
                                  ByRef tauxcomt32ter As Object, _
                                  ByRef justt32ter As Object) As Short
        Return traittgen(3, t32typs, t32tcc, t32tald, t32tacc, t32tdate, t32tpresta, t32tspecia, tauxt32ter, tauxcomt32ter, justt32ter)
    End Function

    ''' <summary>
    ''' Same delegation as traitt32ter, except that it passes 99 to traittgen in place of the
    ''' caller's regime.
    ''' </summary>
    Public Function traitt32bis(ByRef t32bregimpat As Object, _
                                    ByRef t32btyps As Object, _
                                   ByRef t32bcc As Object, _
                                   ByRef t32bald As Object, _
                                   ByRef t32bacc As Object, _
                                   ByRef t32bdate As Object, _
                                   ByRef t32bpresta As Object, _
                                   ByRef t32bspecia As Object, _
                                  ByRef tauxt32bis As Object, _
                                  ByRef tauxcomt32bis As Object, _
                                  ByRef justt32bis As Object) As Short
        Return traittgen(99, t32btyps, t32bcc, t32bald, t32bacc, t32bdate, t32bpresta, t32bspecia, tauxt32bis, tauxcomt32bis, justt32bis)
    End Function
    '------------------------------------------------------------------------------------------


    Public Function gettaux(ByVal tabtaux As Single, _
                            ByVal tabjust As Short, _
                            ByRef sortaux As Single, _
                            ByRef sorjust As Short) As Short
        'fonction qui provient directement de la table (pas de calcul)
        'donc pas de déclaration de variables

        If Not IsDBNull(tabtaux) And Not IsDBNull(tabjust) Then
            ' le champ taux de remboursement contient une valeur
            sortaux = tabtaux
            sorjust = tabjust
            Return 1
        Else
            ' When either table value is DBNull, both outputs are reset to 0 and the function
            ' returns -10, which callers can tell apart from the success code 1.
            sortaux = 0
            sorjust = 0
            Return -10
        End If


    End Function

    ''' <summary>
    ''' Writes the reference date into dateref according to the prestation type and returns -3 when
    ''' a required date is not a valid date. Types "B" and unknown types leave dateref unchanged and
    ''' still return 1, so callers cannot assume dateref was set on success.
    ''' </summary>
    Public Function rech_date_AMO(ByVal date_execution As String, _
                                        ByVal date_de_prescription As String, _
                                        ByVal date_de_facturation As String, _
                                        ByVal typpresd As String, _
                                        ByVal specia As String, _
                                        ByVal actisole As Boolean, _
                                        ByVal datderprest As String, _
                                        ByRef dateref As String, _
                                        ByVal rdregimepat As String) As Short
        'la fonction recherche la date de prestation par rapport au type de consultation
        Select Case typpresd
            Case "R", "A"
                ' And binds tighter than Or, so this reads as (specia is neither 19 nor 36) Or
                ' soinsdentaires is False. The dental branch below is therefore taken only for
                ' specialities 19 or 36 when soinsdentaires is True.
                If Not specia = 19 And Not specia = 36 Or declare32.soinsdentaires = False Then
                    'fonctionnement normal
                    If Not IsDate(date_execution) Then
                        ' date d'execution soins illisibles
                        Return -3
                    End If
                    ' An isolated act always uses the execution date, whatever the regime. The
                    ' execution date was already checked above, so no other date is needed here.
                    If actisole Then
                        dateref = date_execution
                    Else
                        ' Regime 3 keeps the execution date. Other regimes need a valid
                        ' prescription date; for example, regime 1 with an unreadable prescription
                        ' date returns -3.
                        If rdregimepat = 3 Then
                            dateref = date_execution
                        Else
                            If Not IsDate(date_de_prescription) Then Return -3
                            dateref = date_de_prescription
                        End If
                    End If
                Else
                    ' For dental care the billing date must be a valid date, but the value stored
                    ' is datderprest, which is not checked here.
                    If Not IsDate(date_de_facturation) Then Return -3

                    dateref = datderprest
                End If
            Case "H"
                ' Hospital-type prestations follow the same regime split as the non-isolated case,
                ' but they do not check the execution date for regimes other than 3.
                If rdregimepat = 3 Then
                    If Not IsDate(date_execution) Then Return -3
                    dateref = date_execution
                Else
                    If Not IsDate(date_de_prescription) Then Return -3
                    dateref = date_de_prescription
                End If
            Case "B"
            Case Else

        End Select
        Return 1
    End Function

    ''' <summary>
    ''' Looks up the prestation code first and then picks a tauremb1 row by coverage code and
    ''' practitioner type. Codes PH4 and PH7 first try a row specific to that code, then fall back.
    ''' It returns 1 with the rate and justification, or -9 with both set to 0. Quotes in the inputs
    ''' are doubled before being placed in the SQL text.
    ''' </summary>
    Function selectt81(ByRef t81couv As Object, _
                             ByRef t81typresc As Object, _
                             ByRef t81ald As Object, _
                             ByRef t81presta As Object, _
                             ByRef t81taux As Object, _
                             ByRef t81just As Object) As Short

        Dim nomtempo As String
        Dim stsql As String
        stsql = " select * from prestations where code = '" & Replace(t81presta & "", "'", "''") & "'"
        snapspec = bdd.OpenRecordset(stsql, RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF are both true only on an empty recordset, so an unknown prestation code ends
        ' here with -9.
        If snapspec.EOF And snapspec.BOF Then
            t81taux = 0
            t81just = 0
            selectt81 = -9
            snapspec.Close()
            snapspec = Nothing
            Exit Function
        End If
        snapspec.MoveFirst()
        ' The case is chosen from the code stored in the table, which under Option Compare Text
        ' also matches when t81presta differs only in letter case.
        Select Case snapspec.Fields("code").Value
            Case "PH4" 'medicament dentaire
                ' PH4 first looks for a row dedicated to PH4. For example, coverage "X" with type
                ' "Y" and no PH4 row falls back to any row for "X" and "Y", whatever its prest
                ' value.
                nomtempo = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "' AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "' AND prest='PH4'"
                snapncf = bdd.OpenRecordset(nomtempo, RecordsetTypeEnum.dbOpenSnapshot)
                If Not (snapncf.EOF And snapncf.BOF) Then
                    snapncf.MoveFirst()
                    t81taux = snapncf.Fields("tauxremb").Value
                    t81just = snapncf.Fields("justifexo").Value
                    selectt81 = 1
                    snapncf.Close()
                    snapncf = Nothing
                    snapspec.Close()
                    snapspec = Nothing
                    Exit Function
                Else

                    nomtempo = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "' AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "' "
                    snapncf = bdd.OpenRecordset(nomtempo, RecordsetTypeEnum.dbOpenSnapshot)
                    If Not (snapncf.EOF And snapncf.BOF) Then
                        snapncf.MoveFirst()
                        t81taux = snapncf.Fields("tauxremb").Value
                        t81just = snapncf.Fields("justifexo").Value
                        selectt81 = 1
                        snapncf.Close()
                        snapncf = Nothing
                        snapspec.Close()
                        snapspec = Nothing
                        Exit Function
                    End If
                    ' If neither PH4 query finds a row, the recordsets are closed but no return
                    ' code is set. The function then returns 0 and leaves t81taux and t81just as
                    ' the caller passed them.
                    snapncf.Close()
                    snapncf = Nothing
                    snapspec.Close()
                    snapspec = Nothing
                End If
            Case "PH7" 'medicament précialisés
                nomtempo = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "' AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "' AND prest='PH7'"
                snapncf = bdd.OpenRecordset(nomtempo, RecordsetTypeEnum.dbOpenSnapshot)
                If Not (snapncf.EOF And snapncf.BOF) Then
                    snapncf.MoveFirst()
                    t81taux = snapncf.Fields("tauxremb").Value
                    t81just = snapncf.Fields("justifexo").Value
                    selectt81 = 1
                    snapncf.Close()
                    snapncf = Nothing
                    snapspec.Close()
                    snapspec = Nothing
                    Exit Function
                Else

                    ' The PH7 fallback, unlike the PH4 one, only accepts a generic row whose prest
                    ' is null. A row dedicated to another code is never used for PH7.
                    nomtempo = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "' AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "'AND prest is null"
                    snapncf = bdd.OpenRecordset(nomtempo, RecordsetTypeEnum.dbOpenSnapshot)
                    If Not (snapncf.EOF And snapncf.BOF) Then
                        snapncf.MoveFirst()
                        t81taux = snapncf.Fields("tauxremb").Value
                        t81just = snapncf.Fields("justifexo").Value
                        selectt81 = 1
                        snapncf.Close()
                        snapncf = Nothing
                        snapspec.Close()
                        snapspec = Nothing
                        Exit Function
                    End If
                    snapncf.Close()
                    snapncf = Nothing
                    snapspec.Close()
                    snapspec = Nothing
                    t81taux = 0
                    t81just = 0
                    selectt81 = -9
                End If
            Case Else
                ' Every other code uses only the generic row with a null prest.
                nomtempo = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "' AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "' AND prest is null"
                snapncf = bdd.OpenRecordset(nomtempo, RecordsetTypeEnum.dbOpenSnapshot)
                If Not (snapncf.EOF And snapncf.BOF) Then
                    snapncf.MoveFirst()
                    t81taux = snapncf.Fields("tauxremb").Value
                    t81just = snapncf.Fields("justifexo").Value
                    selectt81 = 1
                    snapncf.Close()
                    snapncf = Nothing
                    snapspec.Close()
                    snapspec = Nothing
                Else
                    t81taux = 0
                    t81just = 0
                    selectt81 = -9
                    snapncf.Close()
                    snapncf = Nothing
                    snapspec.Close()
                    snapspec = Nothing
                End If
        End Select
    End Function
    ''' <summary>
    ''' Only the maternity or accident rate and the SMG flag are applied here, so tauxprestap and
    ''' tauxbasep are left as the caller passed them. resultf starts at 0 and only changes in the
    ''' branches below.
    ''' </summary>
    Public Function tauxassurance(ByRef preregimepat As Short, _
                                    ByRef pretypeprofs As Object, _
                                    ByRef precc As Object, _
                                    ByRef preALD As Object, _
                                    ByRef preacc As Object, _
                                    ByRef predate As Object, _
                                    ByRef predatnai As Object, _
                                    ByRef pretrentej As Object, _
                                    ByRef prepresta As Object, _
                                    ByRef precoeffk As Object, _
                                    ByRef prebudget As Object, _
                                    ByRef preactexo As Object, _
                                    ByRef pretraitexo As Object, _
                                    ByRef tauxassurp As Object, _
                                    ByRef tauxprestap As Object, _
                                    ByRef tauxbasep As Object, _
                                    ByRef justassurp As Object, _
                                    ByRef justprestap As Object, _
                                    ByRef justbasep As Object) As Short

        Dim resul As Short
        Dim resultf As Short

        ' initialisation

        tauxassurp = 0

        'traitement si FSE associee

        'acte assurance maternite
        Const matfse = "O"
        'acte mobilieremploiaccidentfse
        Const acctfse = "O"


        ' Regime 4 uses traitt43 and every other regime uses traitt3. Both write the insurance
        ' rate and justification directly into the caller's variables.
        If facfse.ident.matfse = matfse Or facfse.ident.acctfse = acctfse Then

            If preregimepat <> 4 Then
                resul = traitt3(preregimepat, pretypeprofs, precc, predate, prepresta, tauxassurp, justassurp)
            Else

                resul = traitt43(preregimepat, pretypeprofs, precc, predate, prepresta, tauxassurp, justassurp)
            End If


            ' A lookup result of zero or below is kept as the return value unless the rate found
            ' is 100, which counts as success and returns at once. A positive result leaves
            ' resultf at 0.
            If resul <= 0 Then
                resultf = resul
                If tauxassurp = 100 Then
                    resultf = 1
                    Return resultf
                End If
            End If
        End If

        ' The SMG flag overrides the earlier outcome with a 100% rate, justification 0 and return
        ' code 1.
        If facfse.ident.SMGfse = "O" Then
            tauxassurp = 100
            justassurp = 0
            resultf = 1
        End If

        Return resultf
    End Function
    ''' <summary>
    ''' All six outputs are reset to 0 first, so any rate not reached by the steps below reads as 0
    ''' for the caller.
    ''' </summary>
    Public Function tauxauxphar(ByRef codregim As Short, _
                                 ByRef txpps As Object, _
                                 ByRef txpcc As Object, _
                                 ByRef txpacc As Object, _
                                 ByRef txpdater As Object, _
                                 ByRef txpdatnais As Object, _
                                 ByRef txppresta As Object, _
                                 ByRef txpbudget As Object, _
                                 ByRef txpactexo As Object, _
                                 ByRef txptraitexo As Object, _
                                 ByRef txptrentej As Object, _
                                 ByRef tauxassurx As Object, _
                                 ByRef tauxprestax As Object, _
                                 ByRef tauxtheorx As Object, _
                                 ByRef justassurx As Object, _
                                 ByRef justprestax As Object, _
                                 ByRef justtheorx As Object) As Short
        Dim resul, resultf As Short

        ' initialisation

        tauxassurx = 0
        tauxprestax = 0
        tauxtheorx = 0
        justassurx = 0
        justprestax = 0
        justtheorx = 0

        'traitement si FSE associee

        'acte assurance maternite
        Const matfse = "O"

        'acte mobilieremploiaccidentfse
        Const acctfse = "O"


        ' And binds tighter than Or: maternity applies to every regime, but the accident flag only
        ' counts for regime 4. For example, regime 3 with only acctfse = "O" skips this step.
        If facfse.ident.matfse = matfse Or codregim = 4 And facfse.ident.acctfse = acctfse Then
            If codregim <> 4 Then


                resul = traitt3(codregim, txpps, txpcc, txpdater, txppresta, tauxassurx, justassurx)


            Else


                resul = traitt43(codregim, txpps, txpcc, txpdater, txppresta, tauxassurx, justassurx)


            End If


            If resul <= 0 Then
                resultf = resul
                If tauxassurx = 100 Then
                    resultf = 1
                    Return resultf
                End If
            End If
        End If

        ' Exemption applies when either the act or the treatment is flagged exempt, and this
        ' branch always returns before the long-term and theoretical steps.
        If txpactexo = "O" Or txptraitexo = "O" Then

            ' Regime 3 uses traitt5 from the alignment date onwards and traitt35 before it.
            ' Regimes 5 and 7 both use traitt55, regime 4 uses traitt45, and any other regime uses
            ' traitt5.
            Select Case codregim
                Case 3
                    If ssvfse.date_de_reference_AMO >= datealignementampi Then
                        resul = traitt5(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                    Else
                        resul = traitt35(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                    End If
                Case 4
                    resul = traitt45(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                Case 5 ' rmc confem
                    resul = traitt55(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                Case Is = 7
                    resul = traitt55(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                Case Else
                    resul = traitt5(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)

            End Select
            ' Exempt claims return here, so the long-term and theoretical steps below never run
            ' for them. A negative exemption lookup result is returned unless it produced a full
            ' 100% rate; anything else returns 1.
            If resul < 0 Then
                resultf = resul
                If tauxprestax = 100 Then
                    resultf = 1
                End If
            Else
                resultf = 1
            End If
            Return resultf

        End If
        ' resul here still holds the maternity or accident result, or 0 if that step did not run.
        ' A negative value is kept as the provisional return code unless the exemption rate is
        ' already 100.
        If resul < 0 Then
            resultf = resul
            If tauxprestax = 100 Then
                resultf = 1
                Return resultf
            End If
        End If

        ' The long-term step follows the same regime and date split, using traitt6, traitt36 and
        ' traitt46, and it also passes the birth date. If this step returns 0 or below and the
        ' rate found is not 100, its code is kept as resultf, but the function still goes on to
        ' the theoretical step.
        If txptrentej = "O" Then
            Select Case codregim
                Case 3
                    If ssvfse.date_de_reference_AMO >= datealignementampi Then
                        resul = traitt6(codregim, txpps, txpcc, txpdater, txpdatnais, txppresta, txptrentej, tauxprestax, justprestax)
                    Else
                        resul = traitt36(codregim, txpps, txpcc, txpdater, txpdatnais, txppresta, txptrentej, tauxprestax, justprestax)
                    End If
                Case 4
                    resul = traitt46(codregim, txpps, txpcc, txpdater, txpdatnais, txppresta, txptrentej, tauxprestax, justprestax)
                Case Else
                    resul = traitt6(codregim, txpps, txpcc, txpdater, txpdatnais, txppresta, txptrentej, tauxprestax, justprestax)
            End Select
            If resul <= 0 Then
                resultf = resul
                If tauxprestax = 100 Then
                    resultf = 1
                    Return resultf
                End If
            End If
        End If

        ' Regimes 4, 7 and 9 skip the theoretical rate, so tauxtheorx stays 0 and the function
        ' returns 1, even if an earlier step left a negative code.
        If codregim = 4 Or codregim = 7 Or codregim = 9 Then
            resultf = 1

        Else
            ' Only regime 3 before the alignment date uses traitt37, which also takes the coverage
            ' code and the budget. All other cases use traitt7 without them. The final code is the
            ' theoretical lookup's negative result, or 1.
            If codregim = 3 And ssvfse.date_de_reference_AMO < datealignementampi Then
                resul = traitt37(codregim, txpps, txpcc, txpdater, txppresta, txpbudget, tauxtheorx, justtheorx)

            Else
                resul = traitt7(codregim, txpps, txpdater, txppresta, tauxtheorx, justtheorx)

            End If


            If resul < 0 Then
                resultf = resul
            Else
                resultf = 1
            End If
        End If

        Return resultf


    End Function
End Module
