' Works out reimbursement rates and justification codes for a billed service from the patient's
' regime, the practitioner type, the coverage and the service dates. rech_date_AMO chooses the
' reference date. selectt81 reads a rate from tauremb1, falling back from a service-specific row
' to a generic one. tauxassurance and tauxauxphar pick a traitt* routine by regime number and
' flags on the global facfse, and stop early once a rate of 100 is found. The recordsets are
' module-level and shared: selectt81 reopens, closes and clears snapspec and snapncf on every
' call. Results are 1 for success, and 0 or negative codes otherwise.
Public Partial Module Tauremb
    Public tauxmanuelreg7 As Single
    ''' <summary>
    ''' Shared DAO recordsets. selectt81 overwrites snapspec and snapncf, and closes and sets them
    ''' to Nothing before it returns, so no caller can hold either one across a call.
    ''' </summary>
    Public snapcouv, snapremb, snapbase7, snapbase37, snapncf, snapspe, snapspec, snapRATP As DAO.Recordset
    ''' <summary>
    ''' Cut-over date for regime 3 in tauxauxphar. A date_de_reference_AMO on or after it uses the
    ''' generic traitt5/traitt6/traitt7; an earlier one uses traitt35/traitt36/traitt37.
    ''' </summary>
    Public datealignementampi As Date
    '-------------------------------------------------------------------------------------------------------------------
    ' Mise en conformit- facture BORDEREAU ou SIMPLIFIEE - n176 - 22 09 2015
    '-------------------------------------------------------------------------------------------------------------------
    Public wregimpat As Short
    Public wcodcouv As String
    '=====================================================================================
    Public Function traitt32ter(ByRef t32tregimpat, ByRef t32typs, ByRef t32tcc, ByRef t32tald, ByRef t32tacc, ByRef t32tdate, ByRef t32tpresta, ByRef t32tspecia, ByRef tauxt32ter, ByRef tauxcomt32ter, ByRef justt32ter) As Short
        '=====================================================================================
        traitt32ter = traittgen(3, t32typs, t32tcc, t32tald, t32tacc, t32tdate, t32tpresta, t32tspecia, tauxt32ter, tauxcomt32ter, justt32ter)
    End Function
    '=====================================================================================
    Public Function traitt32bis(ByRef t32bregimpat, ByRef t32btyps, ByRef t32bcc, ByRef t32bald, ByRef t32bacc, ByRef t32bdate, ByRef t32bpresta, ByRef t32bspecia, ByRef tauxt32bis, ByRef tauxcomt32bis, ByRef justt32bis) As Short
        '=====================================================================================
        ' pour traiter PSY st-etienne
        traitt32bis = traittgen(99, t32btyps, t32bcc, t32bald, t32bacc, t32bdate, t32bpresta, t32bspecia, tauxt32bis, tauxcomt32bis, justt32bis)
    End Function
    '========================================================================================================
    Public Function gettaux(ByVal tabtaux As Single, ByVal tabjust As Short, ByRef sortaux As Single, ByRef sorjust As Short) As Short '19@
        '========================================================================================================
        If Not IsDBNull(tabtaux) And Not IsDBNull(tabjust) Then
            ' Copies the table rate and justification into the outputs and reports 1.
            sortaux = tabtaux
            sorjust = tabjust
            gettaux = 1
        Else
            ' Zeroes both outputs and returns -10, so the caller gets a known empty rate rather
            ' than stale values.
            sortaux = 0 : sorjust = 0
            gettaux = -10
        End If
    End Function
    '====================================================================================================================================================
    Public Function rech_date_AMO(ByVal date_execution As String, ByVal date_de_prescription As String, _
                                  ByVal date_de_facturation As String, ByVal typpresd As String, _
                                  ByVal specia As String, ByVal actisole As Boolean, ByVal datderprest As String, ByRef dateref As String, _
                                  ByVal rdregimepat As String) As Short
        '====================================================================================================================================================
        Select Case typpresd
            ' Types R and A. Dental specialities 19 and 36, with the global soinsdentaires flag
            ' set, take the last-service date. A billing date that is not a valid date gives -3. A
            ' typpresd matching none of the cases leaves dateref untouched and still returns 1.
            Case "R", "A"
                ' specia is a String compared with numbers, so the match relies on VB converting
                ' it, e.g. "19" matches 19.
                If (specia = 19 Or specia = 36) And soinsdentaires = True Then
                    If IsDate(date_de_facturation) Then
                        ' Only the validity of date_de_facturation is checked here; datderprest is
                        ' copied as given.
                        dateref = datderprest  ' et non date de facturation qui n'existe pas dans FSE
                    Else
                        rech_date_AMO = -3
                        Exit Function
                    End If
                Else
                    '-------------------------------------------
                    ' Date de rfrence (AMO)
                    ' 1- actes isoles = OUI
                    ' dateref = date d'excution
                    ' 2- actes isoles = NON
                    ' - si AT = OUI, dateref = date d'excution
                    ' - sinon, date de prescription
                    '-------------------------------------------
                    If IsDate(date_execution) Then
                        ' An isolated act always uses the execution date. Otherwise regime 3 uses
                        ' the execution date and every other regime uses the prescription date.
                        ' For example, actisole False with rdregimepat "1" and a valid execution
                        ' date but an empty prescription date returns -3.
                        Select Case actisole
                            Case True
                                dateref = date_execution
                            Case Else ' actes isoles = False
                                Select Case rdregimepat
                                    ' rdregimepat is a String, so "3" matches this numeric case
                                    ' through conversion.
                                    Case 3
                                        dateref = date_execution
                                    Case Else
                                        If IsDate(date_de_prescription) Then
                                            dateref = date_de_prescription
                                        Else
                                            rech_date_AMO = -3
                                            Exit Function
                                        End If
                                End Select
                        End Select
                    Else
                        ' The execution date must be valid even when the prescription date is the
                        ' one kept in dateref.
                        rech_date_AMO = -3
                        Exit Function
                    End If
                End If
            ' Type H does not depend on actisole. Regime 3 needs a valid execution date. Other
            ' regimes need only a valid prescription date, and their execution date is not
            ' checked.
            Case "H"
                Select Case rdregimepat
                    Case 3
                        If Not IsDate(date_execution) Then Return -3
                        dateref = date_execution
                    Case Else
                        If IsDate(date_de_prescription) Then
                            dateref = date_de_prescription
                        Else
                            rech_date_AMO = -3
                            Exit Function
                        End If
                End Select
        End Select
        ' Reached on every path that set dateref, and also when typpresd matched no case.
        rech_date_AMO = 1
    End Function
    '====================================================================================================================================
    Public Function selectt81(ByRef t81couv, ByRef t81typresc, ByRef t81ald, ByRef t81presta, ByRef t81taux, ByRef t81just) As Short
        '====================================================================================================================================
        Dim selprest As String

        Dim lacouv As String
        ' First confirms the service code exists in prestations. Single quotes are doubled so the
        ' value stays inside the SQL literal.
        lacouv = " select * from prestations where code = '" & Replace(t81presta & "", "'", "''") & "'"
        snapspec = bdd.OpenRecordset(lacouv, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' EOF and BOF both true means no row. The outputs are zeroed and -9 is returned before
        ' tauremb1 is consulted.
        If snapspec.EOF And snapspec.BOF Then
            t81taux = 0 : t81just = 0
            snapspec.Close() : snapspec = Nothing
            selectt81 = -9
            Exit Function
        Else
            snapspec.MoveFirst() 'AC1014
            ' Branches on the code stored in the row, so the PH4 and PH7 cases apply only when the
            ' table's code matches exactly.
            Select Case snapspec.Fields("code").Value
                Case "PH4"
                    ' PH4 first looks for a row tied to this service for the coverage and
                    ' practitioner type.
                    selprest = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "'" & " AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "'" & " AND prest='PH4'"
                    snapncf = bdd.OpenRecordset(selprest, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not (snapncf.EOF And snapncf.BOF) Then
                        snapncf.MoveFirst()
                        t81taux = snapncf.Fields("tauxremb").Value
                        t81just = snapncf.Fields("justifexo").Value
                        snapncf.Close()
                        snapncf = Nothing
                        snapspec.Close()
                        snapspec = Nothing
                        selectt81 = 1
                        Exit Function
                    Else
                        ' The PH4 fallback drops the prest filter entirely, so any tauremb1 row
                        ' for this coverage and type can supply the rate, whatever its prest.
                        selprest = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "'" & " AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "' "
                        snapncf = bdd.OpenRecordset(selprest, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                        ' With no row at all, both recordsets are closed but no result is
                        ' assigned. The function returns the Short default 0, and t81taux and
                        ' t81just keep whatever the caller passed in.
                        If snapncf.EOF And snapncf.BOF Then
                            snapncf.Close() : snapncf = Nothing
                            snapspec.Close() : snapspec = Nothing
                        Else
                            snapncf.MoveFirst()
                            t81taux = snapncf.Fields("tauxremb").Value
                            t81just = snapncf.Fields("justifexo").Value
                            snapncf.Close()
                            snapncf = Nothing
                            snapspec.Close()
                            snapspec = Nothing
                            selectt81 = 1
                            Exit Function
                        End If
                    End If

                Case "PH7"
                    ' PH7 mirrors PH4, but its fallback only accepts rows whose prest is null.
                    selprest = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "'" & " AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "'" & " AND prest='PH7'"
                    snapncf = bdd.OpenRecordset(selprest, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not (snapncf.EOF And snapncf.BOF) Then
                        snapncf.MoveFirst()
                        t81taux = snapncf.Fields("tauxremb").Value
                        t81just = snapncf.Fields("justifexo").Value
                        snapncf.Close()
                        snapncf = Nothing
                        snapspec.Close()
                        snapspec = Nothing
                        selectt81 = 1
                        Exit Function
                    Else
                        selprest = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "'" & " AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "'" & "AND prest is null"
                        snapncf = bdd.OpenRecordset(selprest, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                        ' No generic row either: the outputs are zeroed and -9 is returned, as for
                        ' an unknown service.
                        If snapncf.EOF And snapncf.BOF Then
                            snapncf.Close() : snapncf = Nothing
                            snapspec.Close() : snapspec = Nothing
                            t81taux = 0 : t81just = 0
                            selectt81 = -9
                        Else
                            snapncf.MoveFirst()
                            t81taux = snapncf.Fields("tauxremb").Value
                            t81just = snapncf.Fields("justifexo").Value

                            snapncf.Close()
                            snapncf = Nothing
                            snapspec.Close()
                            snapspec = Nothing
                            selectt81 = 1
                            Exit Function
                        End If
                    End If
                ' Any other service code only uses the generic rows with a null prest.
                Case Else

                    selprest = "select * from tauremb1 where codecouverture='" & Replace(Trim(t81couv), "'", "''") & "'" & " AND typeps='" & Replace(Trim(t81typresc), "'", "''") & "'" & " AND prest is null"
                    snapncf = bdd.OpenRecordset(selprest, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    ' Only the first row is read. The query has no ORDER BY, so if several rows
                    ' match, the one chosen depends on the database.
                    If Not (snapncf.EOF And snapncf.BOF) Then
                        snapncf.MoveFirst()
                        t81taux = snapncf.Fields("tauxremb").Value
                        t81just = snapncf.Fields("justifexo").Value
                        snapncf.Close()
                        snapncf = Nothing
                        snapspec.Close()
                        snapspec = Nothing
                        selectt81 = 1
                        Exit Function
                    Else
                        ' No generic row gives zeroed outputs and -9.
                        t81taux = 0 : t81just = 0
                        snapncf.Close()
                        snapncf = Nothing
                        snapspec.Close()
                        snapspec = Nothing
                        selectt81 = -9
                        Exit Function
                    End If

            End Select
        End If


    End Function
    '====================================================================================================================================
    Public Function tauxassurance(ByRef preregimepat As Short, ByRef pretypeprofs As Object, ByRef precc As Object, ByRef preALD As Object, ByRef preacc As Object, ByRef predate As Object, ByRef predatnai As Object, ByRef pretrentej As Object, ByRef prepresta As Object, ByRef precoeffk As Object, ByRef prebudget As Object, ByRef preactexo As Object, ByRef pretraitexo As Object, ByRef tauxassurp As Object, ByRef tauxprestap As Object, ByRef tauxbasep As Object, ByRef justassurp As Object, ByRef justprestap As Object, ByRef justbasep As Object) As Short
        '====================================================================================================================================
        Dim retcod As Short

        ' Starts from rate 0 and result 0, so a caller sees 0 when neither the FSE flags nor SMG
        ' apply.
        tauxassurp = 0
        tauxassurance = 0
        '=====================================================================================
        If facfse.ident.matfse = "O" Or facfse.ident.acctfse = "O" Then
            ' Regime 4 is routed to traitt43 and every other regime to traitt3. The same arguments
            ' are passed to both.
            If preregimepat <> 4 Then
                retcod = traitt3(preregimepat, pretypeprofs, precc, predate, prepresta, tauxassurp, justassurp)
            Else
                retcod = traitt43(preregimepat, pretypeprofs, precc, predate, prepresta, tauxassurp, justassurp)
            End If
            ' Only a zero or negative code is copied into the result. A positive code leaves the
            ' result at 0. A rate of exactly 100 turns the result into 1 and exits, so the SMG
            ' check below is skipped.
            If retcod <= 0 Then
                tauxassurance = retcod
                If tauxassurp = 100 Then
                    tauxassurance = 1
                    Exit Function
                End If
            End If
        End If
        '======================================================================================================================================
        '  SMG
        '======================================================================================================================================
        If facfse.ident.SMGfse = "O" Then
            ' SMG forces rate 100, justification 0 and result 1, replacing any error code set by
            ' the block above.
            tauxassurp = 100
            justassurp = 0
            tauxassurance = 1
        End If
    End Function

    ''' <summary>
    ''' Fills three rate/justification pairs: the assurance rate, the exoneration rate (tauxprestax)
    ''' and the theoretical rate. Each comes from a regime-specific traitt* routine, and the call
    ''' order decides which results survive.
    ''' </summary>
    Public Function tauxauxphar(ByRef codregim As Short, ByRef txpps As Object, ByRef txpcc As Object, ByRef txpacc As Object, ByRef txpdater As Object, ByRef txpdatnais As Object, ByRef txppresta As Object, ByRef txpbudget As Object, ByRef txpactexo As Object, ByRef txptraitexo As Object, ByRef txptrentej As Object, ByRef tauxassurx As Object, ByRef tauxprestax As Object, ByRef tauxtheorx As Object, ByRef justassurx As Object, ByRef justprestax As Object, ByRef justtheorx As Object) As Short
        Dim retcod As Short

        ' Every output is zeroed first, so any pair not reached before an early exit stays at 0.
        tauxassurx = 0 : tauxprestax = 0 : tauxtheorx = 0 : justassurx = 0 : justprestax = 0 : justtheorx = 0
        tauxauxphar = 0

        ' Unlike tauxassurance, acctfse only counts for regime 4. Other regimes need matfse.
        If facfse.ident.matfse = "O" Or (codregim = 4 And facfse.ident.acctfse = "O") Then
            If codregim <> 4 Then
                retcod = traitt3(codregim, txpps, txpcc, txpdater, txppresta, tauxassurx, justassurx)
            Else
                retcod = traitt43(codregim, txpps, txpcc, txpdater, txppresta, tauxassurx, justassurx)
            End If
            ' Same rule as tauxassurance: a zero or negative code becomes the result, and a rate
            ' of 100 ends the function with 1.
            If retcod <= 0 Then
                tauxauxphar = retcod
                If tauxassurx = 100 Then
                    tauxauxphar = 1
                    Exit Function
                End If
            End If
        End If
        '======================================================================================
        If txpactexo = "O" Or txptraitexo = "O" Then
            ' Exoneration branch. Regime 3 splits on the cut-over date, regimes 5 and 7 share
            ' traitt55, and 4 uses traitt45. When this branch runs, the theoretical rate is never
            ' computed and stays 0.
            Select Case codregim
                Case 3
                    If date_de_reference_AMO >= datealignementampi Then
                        retcod = traitt5(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                    Else
                        retcod = traitt35(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                    End If
                Case 4
                    retcod = traitt45(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                Case 5
                    retcod = traitt55(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                Case 7
                    retcod = traitt55(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
                Case Else
                    retcod = traitt5(codregim, txpps, txpcc, txpdater, txppresta, txpactexo, txptraitexo, tauxprestax, justprestax)
            End Select
            ' Here only a negative code is an error; 0 counts as success and yields 1.
            If retcod < 0 Then
                tauxauxphar = retcod
                If tauxprestax = 100 Then tauxauxphar = 1
            Else
                tauxauxphar = 1
            End If
        Else
            ' retcod still holds the code from the traitt3/traitt43 block, or 0 if that block was
            ' skipped, so a negative code from it is carried into the result.
            If retcod < 0 Then
                tauxauxphar = retcod
                If tauxprestax = 100 Then
                    tauxauxphar = 1
                    Exit Function
                End If
            End If

            '====================================================================================================================================
            If txptrentej = "O" Then
                Select Case codregim
                    Case 3
                        If date_de_reference_AMO >= datealignementampi Then
                            retcod = traitt6(codregim, txpps, txpcc, txpdater, txpdatnais, txppresta, txptrentej, tauxprestax, justprestax)
                        Else
                            retcod = traitt36(codregim, txpps, txpcc, txpdater, txpdatnais, txppresta, txptrentej, tauxprestax, justprestax)
                        End If
                    Case 4
                        retcod = traitt46(codregim, txpps, txpcc, txpdater, txpdatnais, txppresta, txptrentej, tauxprestax, justprestax)
                    Case Else
                        retcod = traitt6(codregim, txpps, txpcc, txpdater, txpdatnais, txppresta, txptrentej, tauxprestax, justprestax)
                End Select
                ' A zero or negative code is kept as the result unless the rate found is 100.
                If retcod <= 0 Then
                    tauxauxphar = retcod
                    If tauxprestax = 100 Then
                        tauxauxphar = 1
                        Exit Function
                    End If
                End If
            End If

            '===================================================================================================================================
            'ok pour pouvoir facturer les AT1 qui n'ont pas de prestation sans erreur bloquante
            If codregim = 4 Or codregim = 7 Or codregim = 9 Then
                ' Regimes 4, 7 and 9 return 1 with the theoretical rate left at 0. Any error code
                ' from the earlier steps is overwritten.
                tauxauxphar = 1
            Else

                ' Only regime 3 before the cut-over date uses traitt37, which also takes the
                ' coverage and budget. Every other case uses traitt7, which takes neither.
                If (codregim = 3 And date_de_reference_AMO < datealignementampi) Then
                    retcod = traitt37(codregim, txpps, txpcc, txpdater, txppresta, txpbudget, tauxtheorx, justtheorx)
                Else
                    retcod = traitt7(codregim, txpps, txpdater, txppresta, tauxtheorx, justtheorx)
                End If
                ' This final step decides the result: success here gives 1 even if an earlier step
                ' had set a negative code.
                If retcod < 0 Then
                    tauxauxphar = retcod
                Else
                    tauxauxphar = 1
                End If
            End If
        End If
    End Function
End Module
