' Applies a complementary-coverage contract entered by hand in frmcompmanuel to one beneficiary's
' card data in VITALE.cbenef, and reads back the services field that applies on a given date.
' forcecontratcomp stores the contract in one of two shapes. When modegestion is 2 or the Text2
' code is longer than eight characters, it fills a single Type 109 entry in donneescomp and
' empties the mutuelle and period arrays. Otherwise it empties donneescomp and writes paired
' mutuelle (Type 107) and perdmut (Type 108) entries. The arrays are 1-based, with each count
' equal to its upper bound, and mutuelle i is paired with perdmut i; servicesstscomp depends on
' that pairing.
Imports Fisigrille
Imports TransCAM.vbboite
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module vbcartevitale



    ''' <summary>
    ''' Each branch clears the other shape's arrays first, so only one shape survives a call. Dates
    ''' from Text8 and Text9 are stored with the yyyymmdd0000 pattern, and the code reads them back
    ''' later by character position.
    ''' </summary>
    Sub forcecontratcomp(ByVal indicebenef As Short, ByVal nocontrat As String, ByVal dateavoir As Date, ByRef frm As frmcompmanuel, ByVal compedi As String)
        'cubporthop
        Dim inddonneescomp As Integer

        Dim strdate As String
        Dim datedeb As Date
        Dim datefin As Date

        Dim perdmutbis As Integer

        ' A Text2 code longer than eight characters would not fit the eight-digit padded mutuelle
        ' identifier used in the else branch. So it goes to donneescomp instead, stored
        ' right-trimmed and uppercased but not padded.
        If Strfse.facfse.ident.cc.modegestion = 2 Or Len(frm.Text2.Text) > 8 Then
            If VITALE_TYPE_LECTURE = 1 Then
            End If


            ' A ReDim to 0 leaves only the unused slot 0, which keeps each count equal to its
            ' upper bound at zero.
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Or VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                VITALE.cbenef(indicebenef).nbpermutuelle = 0
                ReDim VITALE.cbenef(indicebenef).mutuelle(0)
                ReDim VITALE.cbenef(indicebenef).perdmut(0)
                VITALE.cbenef(indicebenef).nbmutuelle = 0
            End If

            ' inddroitscomp140 returns the donneescomp index selected by the opening-rights field
            ' and dateavoir; 0 means it found no entry.
            inddonneescomp = inddroitscomp140(indicebenef, VITALE.benef(indicebenef).Fields(VITALE_COMPL_OUVERTURE_DROITS), dateavoir)

            ' When no entry is selected but some exist, the code falls back to entry 1, so the
            ' form overwrites it rather than adding a second entry.
            If inddonneescomp = 0 And VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then inddonneescomp = 1

            ' With no entries at all, a new entry is created at index 1 with twelve fields (0 to
            ' 11) and Type 109, and inddonneescomp points at it.
            If VITALE.cbenef(indicebenef).nbdonneescomp = 0 Then
                VITALE.cbenef(indicebenef).nbdonneescomp = VITALE.cbenef(indicebenef).nbdonneescomp + 1
                ReDim Preserve VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp)
                ReDim Preserve VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp).Fields(11)
                VITALE.cbenef(indicebenef).donneescomp(VITALE.cbenef(indicebenef).nbdonneescomp).FieldsCount = 12
                inddonneescomp = VITALE.cbenef(indicebenef).nbdonneescomp
                VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Type = 109
            Else
            End If

            ' Every field below overwrites what the chosen entry held. The two STS type and
            ' services fields are blanked, and compedi is stored exactly as passed.
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_DEBUTVALID) = VB6.Format(frm.Text8.Text, "yyyymmdd0000")
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_FINVALID) = VB6.Format(frm.Text9.Text, "yyyymmdd0000")
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_COMPB2) = UCase(RTrim(frm.Text2.Text))
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_ADHERENT) = UCase(frm.Text1.Text)
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_ROUTAGE) = UCase(frm.Text3.Text)
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_DOMAINE) = UCase(frm.Text4.Text)
            ' The 00 pattern pads a single-digit treatment indicator, so 3 is stored as 03.
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_INDICTRT) = VB6.Format(frm.Text5.Text, "00")
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_IDENTHOTE) = frm.Text6.Text
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_AIGUILLAGESTS) = frm.Text10.Text
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_TYPSERVSTS) = ""
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_SERVICESSTS) = ""
            VITALE.cbenef(indicebenef).donneescomp(inddonneescomp).Fields(VITALE_COMPL_COMPEDI) = compedi ' cubporthop
        Else
            ' Emptying donneescomp leaves the contract stored only in the mutuelle and perdmut
            ' pairs.
            If VITALE.cbenef(indicebenef).nbdonneescomp > 0 Then
                VITALE.cbenef(indicebenef).nbdonneescomp = 0
                ReDim VITALE.cbenef(indicebenef).donneescomp(0)
            End If

            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 And VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                ' With exactly one pair, the form dates replace period 1 first, so the loop below
                ' tests dateavoir against the newly entered range.
                If VITALE.cbenef(indicebenef).nbpermutuelle = 1 And VITALE.cbenef(indicebenef).nbmutuelle = 1 Then
                    VITALE.cbenef(indicebenef).perdmut(1).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(frm.Text8.Text, "yyyymmdd0000")
                    VITALE.cbenef(indicebenef).perdmut(1).Fields(VITALE_MUT_FINDROITS) = VB6.Format(frm.Text9.Text, "yyyymmdd0000")
                End If
                For perdmutbis = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                    ' Builds a dd/mm/yyyy string from the stored field, taking the year from
                    ' characters 1–4, the month from 5–6 and the day from 7–8. If either date
                    ' fails to parse, the call ends at once and every later step is skipped.
                    strdate = Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    If Not IsDate(strdate) Then Exit Sub
                    datedeb = strdate
                    strdate = Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If Not IsDate(strdate) Then Exit Sub
                    datefin = strdate
                    ' The test is inclusive at both ends. For example, a start ten days before
                    ' dateavoir gives DateDiff -10, which passes <= 0, and an end equal to
                    ' dateavoir gives 0, which passes >= 0.
                    If DateDiff(DateInterval.Day, dateavoir, datedeb) <= 0 And DateDiff(DateInterval.Day, dateavoir, datefin) >= 0 Then
                        ' nocontrat goes to the mutuelle paired with the matching period, if that
                        ' entry exists. The form values then go to the last mutuelle (index
                        ' nbmutuelle), which is the same entry when the matching period is the
                        ' last one.
                        If VITALE.cbenef(indicebenef).nbmutuelle >= perdmutbis Then VITALE.cbenef(indicebenef).mutuelle(perdmutbis).Fields(VITALE_MUT_IDENT) = nocontrat
                        ' In this branch Text2 has at most eight characters, and the 00000000
                        ' pattern left-pads a numeric code, so 1234 becomes 00001234.
                        VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(frm.Text2.Text), "00000000")
                        VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
                        VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_INDICTRT) = VB6.Format(frm.Text5.Text, "00")
                        VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_TYPSERVSTS) = ""
                        VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = ""
                        VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_AIGUILLAGESTS) = frm.Text10.Text
                        ' The call returns at the first covering period, so later periods are left
                        ' untouched.
                        Exit Sub
                    End If
                Next perdmutbis
                ' No period covered dateavoir, so the form's range and contract replace pair 1,
                ' however many pairs exist.
                VITALE.cbenef(indicebenef).perdmut(1).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(frm.Text8.Text, "yyyymmdd0000")
                VITALE.cbenef(indicebenef).perdmut(1).Fields(VITALE_MUT_FINDROITS) = VB6.Format(frm.Text9.Text, "yyyymmdd0000")
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_IDENT) = nocontrat
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(frm.Text2.Text), "00000000")
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_INDICTRT) = VB6.Format(frm.Text5.Text, "00")
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_TYPSERVSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_SERVICESSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_AIGUILLAGESTS) = frm.Text10.Text
            Else
                ' This branch runs when at least one count is zero. Both arrays are emptied so
                ' that the single pair built below sits at index 1 in each.
                If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                    VITALE.cbenef(indicebenef).nbpermutuelle = 0
                    ReDim VITALE.cbenef(indicebenef).perdmut(0)
                End If
                If VITALE.cbenef(indicebenef).nbmutuelle > 0 Then
                    VITALE.cbenef(indicebenef).nbmutuelle = 0
                    ReDim VITALE.cbenef(indicebenef).mutuelle(0)
                End If
                VITALE.cbenef(indicebenef).nbmutuelle = VITALE.cbenef(indicebenef).nbmutuelle + 1
                ReDim Preserve VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle)
                ' The block that SSVBuffer2Bloc builds from tbv is resized to exactly six fields
                ' (0 to 5) and given Type 107 before the form values are written into it.
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                ReDim Preserve VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(5)
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).FieldsCount = 6
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Type = 107

                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_IDENT) = VB6.Format(UCase(frm.Text2.Text), "00000000")
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_GARANTIES) = "OOOOOOOO"
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_INDICTRT) = VB6.Format(frm.Text5.Text, "00")
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_TYPSERVSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_SERVICESSTS) = ""
                VITALE.cbenef(indicebenef).mutuelle(VITALE.cbenef(indicebenef).nbmutuelle).Fields(VITALE_MUT_AIGUILLAGESTS) = frm.Text10.Text
                ' Both counts are zero at this point, so the new period goes to index 1 and pairs
                ' with mutuelle 1.
                VITALE.cbenef(indicebenef).nbpermutuelle = VITALE.cbenef(indicebenef).nbpermutuelle + 1
                ReDim Preserve VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle)
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle) = InterfaceSSV.SSVBuffer2Bloc(tbv)
                ' The period block keeps two fields, start and end of rights, with Type 108.
                ReDim Preserve VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(1)
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).FieldsCount = 2
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Type = 108
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(VITALE_MUT_DEBUTDROITS) = VB6.Format(frm.Text8.Text, "yyyymmdd0000")
                VITALE.cbenef(indicebenef).perdmut(VITALE.cbenef(indicebenef).nbpermutuelle).Fields(VITALE_MUT_FINDROITS) = VB6.Format(frm.Text9.Text, "yyyymmdd0000")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Returns the STS services field of the mutuelle whose paired period covers dateavoir. It
    ''' returns an empty string when there are no periods, when no period covers the date, or when a
    ''' stored date fails to parse.
    ''' </summary>
    Function servicesstscomp(ByVal indicebenef As Integer, ByRef dateavoir As Date) As String
        'cubporthop 131208
        Dim strdate As String
        Dim datedeb As Date
        Dim datefin As Date
        Dim perdmutbis As Short


        ' Because the result starts empty, every early Exit Function returns an empty string.
        servicesstscomp = ""

        ' casspecialsansperiode decides from the two counts, the insured's regime code and the
        ' beneficiary index whether periods are ignored; if so, mutuelle 1 is read directly.
        If casspecialsansperiode(VITALE.cbenef(indicebenef).nbpermutuelle, VITALE.cbenef(indicebenef).nbmutuelle, VITALE.assure.Fields(VITALE_CODE_REGIME), indicebenef) Then
            servicesstscomp = VITALE.cbenef(indicebenef).mutuelle(1).Fields(VITALE_MUT_SERVICESSTS)
        Else
            If VITALE.cbenef(indicebenef).nbpermutuelle > 0 Then
                For perdmutbis = 1 To VITALE.cbenef(indicebenef).nbpermutuelle
                    ' Uses the same character layout as forcecontratcomp. The first unparseable
                    ' date ends the search and returns the empty initial value.
                    strdate = Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                    If Not IsDate(strdate) Then Exit Function
                    datedeb = strdate
                    strdate = Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(indicebenef).perdmut(perdmutbis).Fields(VITALE_MUT_FINDROITS), 1, 4)
                    If Not IsDate(strdate) Then Exit Function
                    datefin = strdate
                    ' A period with no mutuelle at the same index is skipped rather than read, so
                    ' the result depends on the two arrays staying in step.
                    If VITALE.cbenef(indicebenef).nbmutuelle >= perdmutbis Then
                        ' Both ends are inclusive, the same test used in forcecontratcomp.
                        If DateDiff(DateInterval.Day, dateavoir, datedeb) <= 0 And DateDiff(DateInterval.Day, dateavoir, datefin) >= 0 Then
                            servicesstscomp = VITALE.cbenef(indicebenef).mutuelle(perdmutbis).Fields(VITALE_MUT_SERVICESSTS)
                            Exit Function
                        End If
                    End If
                Next
                ' Reached only when every period parsed and none covered dateavoir.
                servicesstscomp = ""
            End If
        End If
    End Function

    'Module vbcartevitale
End Module
'Namespace TransCAM
