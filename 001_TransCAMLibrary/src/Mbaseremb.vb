' Computes the reimbursement base for one billed act, or returns a negative code for the first
' check that fails. baseremb validates inputs, may force an overseas tariff zone from INI
' settings, and routes the act by the type code in typrof1. The "R" route goes to baserembpres.
' The "A" and "B" routes go to baserembaux. Both routes read a unit price and flat surcharges from
' the prixprest table through liretarifss, pick a surcharge with the traitB helpers, and cap the
' result against the fee charged. The shared field resul carries each step's status to the next
' check.
Imports DAO

Public Module Mbaseremb
    ''' <summary>
    ''' Status of the latest traitB step, shared by every function in the module. Each step
    ''' overwrites it before it is tested, so its value is meaningful only right after the call that
    ''' set it.
    ''' </summary>
    Public resul As Short
    Public snapcle As Recordset
    ''' <summary>
    ''' Recordsets for the equipment table, used by traitB5 (snapirm) and traitB4 (snapsca). Each is
    ''' opened and closed inside a single call.
    ''' </summary>
    Public snapirm As Recordset
    Public snapsca As Recordset

    ''' <summary>
    ''' Returns 1 on success, with the base in base1 and the surcharge in majorfin. Otherwise it
    ''' returns a negative code from its own checks, or one passed up from the routine it called.
    ''' </summary>
    Public Function baseremb(ByRef dateact1 As Object, ByRef datderpreta1 As Object, ByRef datbas1 As Object, ByRef datinstal1 As Object, ByRef typrof1 As Object, ByRef speciaps1 As Object, ByRef codconvent1 As Object, ByRef codpresta1 As Object, ByRef coefK1 As Object, ByRef cprestacompl1 As Object, ByRef clasapar1 As Object, zonetarif1 As Object, ByRef zonimplant1 As Object, _
 ByRef numexam1 As Object, ByRef prixuni1 As Double, ByRef qte1 As Object, ByRef monthono1 As Object, ByRef natmajo1 As Object, ByRef majorfin As Object, ByRef base1 As Object, ByRef denombrement1 As Object) As Short
        ' Scratch surcharge values that baserembpres and baserembaux fill ByRef. They are never
        ' read after the call.
        Dim Majo7, Majo8, Majo9, Majo10, Majo11, Majo12 As Single

        ' A count of zero becomes 1, so the "A" route multiplies the quantity by 1 and does not
        ' zero it. For example, qte 3 with denombrement 0 passes 3.
        If denombrement1 = 0 Then
            denombrement1 = 1
        End If

        ' Cleared first, so a route that adds no surcharge leaves 0. traitB13 and traitB14 then
        ' add nothing.
        majorfin = 0

        ' A caller-supplied base survives only for LPP codes, where baserembaux uses a nonzero
        ' base1 as the price. Any other code starts from 0.
        If donfds.typenomenclature(codpresta1) <> "LPP" Then
            base1 = 0
        End If

        ' The checks run in order, and only the first failure sets the code. For example, a
        ' speciaps of 0 or 81 gives -6, and a convention of 4 gives -17.
        If Not IsNumeric(speciaps1) Then
            baseremb = -6
        ElseIf speciaps1 = 0 Or speciaps1 > 80 Then
            baseremb = -6
        ElseIf Not IsNumeric(codconvent1) Then
            baseremb = -17
        ElseIf codconvent1 <> 0 And codconvent1 <> 1 And codconvent1 <> 2 And codconvent1 <> 3 Then
            baseremb = -17
        ElseIf Not IsNumeric(monthono1) Then
            baseremb = -16
        ElseIf Not IsNumeric(qte1) Then
            baseremb = -19
        ElseIf Not IsNumeric(coefK1) Then
            baseremb = -20
        ElseIf zonetarif1 = "" Then
            ' zonetarif1 is passed by value, so the overseas zone forced below changes only the
            ' copy used in this call.
            baseremb = -13
        Else
            ' tarifs outre-mer
            If declare32.GetPrivateProfileint("general", "tarifOM", 0, structures_publiques_librairie.tcecini) = 1 Then
                If declare32.GetPrivateProfileint("general", "tarifantilles", 0, structures_publiques_librairie.tcecini) = 1 Then
                    zonetarif1 = 98
                End If
                If declare32.GetPrivateProfileint("general", "tarifguyanereunion", 0, structures_publiques_librairie.tcecini) = 1 Then
                    zonetarif1 = 97
                End If
                If declare32.GetPrivateProfileint("general", "tarifmayotte", 0, structures_publiques_librairie.tcecini) = 1 Then
                    zonetarif1 = 96
                End If
            End If

            ' "A" and "B" share the auxiliary path, but only "A" multiplies the quantity by the
            ' count. "H" takes the fee charged as the base.
            Select Case typrof1
                Case "R"
                    baseremb = baserembpres(dateact1, datderpreta1, datbas1, datinstal1, typrof1, speciaps1, codconvent1, codpresta1, coefK1, cprestacompl1, clasapar1, zonetarif1, zonimplant1, numexam1, prixuni1, qte1, monthono1, natmajo1, Majo7, Majo8, Majo9, Majo10, Majo11, Majo12, majorfin, base1)
                Case "A"
                    ' Only the "A" route passes qte1 * denombrement1. The "B" route, below, passes
                    ' the raw quantity.
                    baseremb = baserembaux(dateact1, datbas1, speciaps1, codconvent1, codpresta1, coefK1, cprestacompl1, zonetarif1, prixuni1, qte1 * denombrement1, monthono1, natmajo1, Majo8, Majo11, majorfin, base1)
                Case "H"
                    base1 = monthono1
                    baseremb = 1
                Case "B"
                    baseremb = baserembaux(dateact1, datbas1, speciaps1, codconvent1, codpresta1, coefK1, cprestacompl1, zonetarif1, prixuni1, qte1, monthono1, natmajo1, Majo8, Majo11, majorfin, base1)
                Case Else
                    baseremb = -2
            End Select
        End If

        Exit Function


    End Function


    ''' <summary>
    ''' Returns 1 or a negative code. The result is typed Object, so baseremb converts it to Short.
    ''' The base is written to baseaux, and the chosen surcharge to Majofin.
    ''' </summary>
    Public Function baserembaux(ByRef datactaux As Object, ByRef datebaseaux As Object, ByRef speciaux As Object, ByRef conventaux As Object, ByRef prestaux As Object, ByRef coefaux As Object, ByRef prestacomplaux As Object, ByRef zontarifaux As Object, ByRef prixuaux As Double, ByRef qteaux As Object, ByRef monthonoaux As Object, ByRef natmajaux As Object, ByRef Majo8 As Object, ByRef Majo11 As Object, ByRef Majofin As Object, ByRef baseaux As Object) As Object


        baserembaux = 0
        ' Sets the tariff date to the act date, then loads the unit price for that date into
        ' prixuaux.
        resul = traitB1(datactaux, datebaseaux)
        If resul < 0 Then
            baserembaux = resul
            Exit Function
        End If
        resul = traitB2(datebaseaux, speciaux, conventaux, prestaux, zontarifaux, prixuaux)
        If resul < 0 Then
            baserembaux = resul
            Exit Function
        End If
        ' For ATD and ATL, the fee charged becomes the base, with no surcharge or price
        ' calculation.
        If prestaux = "ATD" Or prestaux = "ATL" Then
            baserembaux = 1
            baseaux = monthonoaux
            Exit Function
        End If

        ' For LPP codes, a nonzero incoming base is kept, and a zero base falls back to the fee
        ' charged. That value also replaces the unit price read by traitB2.
        If donfds.typenomenclature(prestaux) = "LPP" Then
            If baseaux = 0 Then
                baseaux = monthonoaux
            End If
            prixuaux = baseaux
            baserembaux = 1
            Exit Function
        End If

        ' Speciality 27 skips the surcharge lookup, so Majofin keeps its incoming value (0 when
        ' called from baseremb).
        If speciaux = 27 Then
            GoTo suite_R_chgt_cont

        End If
        ' An "N" or "F" complement forces natmajaux to "F". The returned 0 for other complements
        ' is not negative, so the flow continues.
        resul = traitB6bis(prestaux, prestacomplaux, natmajaux)
        If resul < 0 Then
            baserembaux = resul
            Exit Function
        End If
        ' "" adds no surcharge. "N" reads the Majornuit column through traitB8, and "F" reads the
        ' Majordjf column through traitB11. Any other complement returns -15.
        Select Case prestacomplaux
            Case ""
            Case "N"
                resul = traitB8(datebaseaux, speciaux, conventaux, prestaux, zontarifaux, Majo8)
                ' The rounded surcharge is stored before resul is checked, so Majofin is written
                ' even when the lookup fails.
                Majofin = arrondi1(Majo8)
                If resul < 0 Then
                    baserembaux = resul
                    Exit Function
                End If
            Case "F"
                resul = traitB11(datebaseaux, speciaux, conventaux, prestaux, zontarifaux, Majo11)
                Majofin = arrondi1(Majo11)
                If resul < 0 Then
                    baserembaux = resul
                    Exit Function
                End If
            Case Else
                baserembaux = -15
                Exit Function

        End Select
suite_R_chgt_cont:
        ' The base is quantity × coefficient × unit price + surcharge, capped by a nonzero fee
        ' charged.
        resul = traitB13(coefaux, prixuaux, qteaux, monthonoaux, Majofin, baseaux)
        If resul < 0 Then
            baserembaux = resul
            Exit Function
        End If
        Exit Function


    End Function

    ''' <summary>
    ''' Returns 1 or a negative code, and writes the base to basepres and the surcharge to Majopfin.
    ''' Steps run in this order: date, equipment acts, unit price, flat-fee acts, surcharge, base.
    ''' </summary>
    Function baserembpres(ByRef dateact As Object, ByRef datderpresta As Object, ByRef datbas As Object, ByRef datinstal As Object, ByRef profsant As Object, ByRef speciaps As Object, ByRef codconvent As Object, ByRef codpresta As Object, ByRef coefK As Object, ByRef cprestacompl As Object, ByRef clasapar As Object, ByRef zonetarif As Object, ByRef zonimplant As Object, _
    ByRef numexam As Object, ByRef prixuni As Double, ByRef qte As Object, ByRef monthono As Object, ByRef natmajo As Object, ByRef Majop7 As Object, ByRef Majop8 As Object, ByRef Majop9 As Object, ByRef Majop10 As Object, ByRef Majop11 As Object, ByRef Majop12 As Object, ByRef Majopfin As Object, ByRef basepres As Object) As Short

        ' Specialities 18, 19 and 36 use traitB1bis only when soinsdentaires is True. That helper
        ' can take the date of the last prestation instead of the act date.
        If (speciaps <> 18 And speciaps <> 19 And speciaps <> 36) Or soinsdentaires = False Then
            resul = traitB1(dateact, datbas)
            If resul < 0 Then
                baserembpres = resul
                Exit Function
            End If
        Else
            resul = traitB1bis(dateact, datderpresta, datbas, speciaps, codpresta)
            If resul < 0 Then
                baserembpres = resul
                Exit Function
            End If
        End If

        ' For specialities 6 and 76, codes "035" and "753" are priced from the APPAREILS table,
        ' and their result is returned directly, with no surcharge.
        If (speciaps = 6 Or speciaps = 76) And (codpresta = "035" Or codpresta = "753") Then
            If codpresta = "035" Then
                baserembpres = traitB4(datinstal, clasapar, zonimplant, numexam, monthono, basepres)
                Exit Function
            End If
            If codpresta = "753" Then ' ancien 101
                baserembpres = traitB5(datinstal, clasapar, zonimplant, numexam, monthono, basepres)
                Exit Function
            End If
        End If

        ' "A" and "AM" skip this unit-price lookup, because traitB14 reads the price itself.
        If (codpresta <> "A" And codpresta <> "AM") Then
            resul = traitB2(datbas, speciaps, codconvent, codpresta, zonetarif, prixuni)
            If resul < 0 Then
                baserembpres = resul
                Exit Function
            End If
        End If
        If codpresta = "ATD" Or codpresta = "ATL" Then
            baserembpres = 1
            basepres = monthono

            Exit Function
        End If

        ' "" also goes through majoration. There, neither surcharge block runs, so Majopfin stays
        ' 0.
        If cprestacompl = "N" Or cprestacompl = "F" Or cprestacompl = "" Then

            resul = majoration(datbas, speciaps, codconvent, codpresta, coefK, cprestacompl, zonetarif, prixuni, natmajo, Majop7, Majop8, Majop9, Majop10, Majop11, Majop12, Majopfin)
            If resul < 0 Then
                baserembpres = resul

                Exit Function
            End If
        Else
            ' "U" takes the surcharge straight from complementprestationurgence, with no table
            ' lookup.
            If cprestacompl = "U" Then

                Majopfin = complementprestationurgence
            Else
                baserembpres = -15
                Exit Function
            End If
        End If
        ' "A" and "AM" cap the table price plus surcharge against the fee. Every other code uses
        ' the quantity formula in traitB13.
        If (codpresta = "A" Or codpresta = "AM") Then
            baserembpres = traitB14(datbas, speciaps, codconvent, codpresta, zonetarif, prixuni, monthono, Majopfin, basepres)
        Else
            baserembpres = traitB13(coefK, prixuni, qte, monthono, Majopfin, basepres)
        End If
        Exit Function

    End Function

    ''' <summary>
    ''' traitB6 first classifies the surcharge as flat ("F") or percentage ("P"). For "P", the
    ''' percentage amount is compared with the table amount, and the larger one is used, within a
    ''' cap.
    ''' </summary>
    Public Function majoration(ByRef mdatebase As Object, ByRef mspecia As Object, ByRef mconvent As Object, ByRef mpresta As Object, ByRef mcoef As Object, ByRef mprestacompl As Object, ByRef mzontarif As Object, ByRef prixumaj As Double, ByRef natmaj As Object, ByRef majob7 As Object, ByRef majob8 As Object, ByRef MajoB9 As Object, ByRef MajoB10 As Object, ByRef MajoB11 As Object, ByRef MajoB12 As Object, ByRef Majofin As Object) As Object

        majoration = 0
        resul = traitB6(mspecia, mpresta, mcoef, mprestacompl, natmaj)
        If resul < 0 Then
            majoration = resul
            Exit Function
        End If

        ' The "N" complement compares 10% of coefficient × price with the Majornuit table value,
        ' capped at 15 × price in traitB9.
        If mprestacompl = "N" Then

            Select Case natmaj
                Case "P"
                    traitB7(mcoef, prixumaj, majob7)
                    resul = traitB8(mdatebase, mspecia, mconvent, mpresta, mzontarif, majob8)
                Case "F"
                    resul = traitB8(mdatebase, mspecia, mconvent, mpresta, mzontarif, majob8)

            End Select
            If resul < 0 Then
                majoration = resul
                Exit Function
            End If
            ' traitB9's result is not checked. Majofin receives whatever traitB9 wrote.
            resul = traitB9(prixumaj, natmaj, majob7, majob8, MajoB9)
            Majofin = MajoB9
        End If


        ' The "F" complement compares 5% of coefficient × price with the Majordjf table value,
        ' capped at 8 × price in traitB12.
        If mprestacompl = "F" Then


            Select Case natmaj
                Case "P"
                    traitB10(mcoef, prixumaj, MajoB10)

                    resul = traitB11(mdatebase, mspecia, mconvent, mpresta, mzontarif, MajoB11)

                Case "F"
                    resul = traitB11(mdatebase, mspecia, mconvent, mpresta, mzontarif, MajoB11)
            End Select
            If resul < 0 Then
                majoration = resul
                Exit Function
            End If
            resul = traitB12(prixumaj, natmaj, MajoB10, MajoB11, MajoB12)
            Majofin = MajoB12
        End If ' prestcompl="F"


    End Function

    ''' <summary>
    ''' Copies the act date into the tariff date, and always succeeds.
    ''' </summary>
    Function traitB1(ByRef datacte, ByRef datebase) As Object
        datebase = datacte
        traitB1 = CShort(1)
    End Function

    ''' <summary>
    ''' Returns 5% of coefficient × unit price. For example, coefficient 20 and price 10 give 20 × 5
    ''' × 10 / 100 = 10.
    ''' </summary>
    Function traitB10(ByRef coef10, ByRef prixuB2, ByRef MajoB10) As Short
        MajoB10 = coef10 * 5 * prixuB2 / 100
        traitB10 = 1
    End Function
    ''' <summary>
    ''' Looks up a tariff row valid on datebase, widening the search step by step. The price comes
    ''' from prixconv for conventions 1 to 3 and from prixauto for convention 0. The surcharges come
    ''' from Majornuit and Majordjf. Returns 1, -14 when no row exists, -22 when every row has
    ''' expired, or -17 for another convention.
    ''' </summary>
    Function liretarifss(ByVal datebase As Date, ByVal specia As Integer, ByVal convention As Integer, ByVal zonetarif As Integer, ByVal prestation As String, ByRef prixprest As Single, ByRef majodjf As Single, ByRef majonuit As Single) As Integer

        Dim requete As String
        Dim resset1 As Recordset

        liretarifss = 1
        ' Doubles any double quotes, because prestation is embedded inside a double-quoted SQL
        ' literal.
        prestation = Replace(prestation, Chr(34), Chr(34) & Chr(34))

        'récupère les honos et majos


        ' extraction du tarif s'il existe pour cette zone, ce conventions et cette specia )
        requete = "select * from prixprest" & posteuro & " where specia=" & specia & _
                  " and prestation=" & Chr(34) & prestation & Chr(34) & " and zonetarif=" & zonetarif & "  and convention = " & convention & _
                  " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"

        ' The first attempt matches speciality, prestation, zone and convention, with debutvalid ≤
        ' datebase ≤ finvalid. Dates use the #MM/dd/yyyy# form of DAO/Jet SQL.
        resset1 = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)

        ' zone outre-mer : tarif specifique
        If resset1.EOF And resset1.BOF Then
            ' Zones above 90 keep the zone but drop the convention filter. Other zones fall back
            ' to zone 0 for the same speciality.
            If zonetarif > 90 Then
                requete = "select * from prixprest" & posteuro & " where specia=" & specia & " and prestation=" & Chr(34) & Trim(prestation) & Chr(34) & " and zonetarif=" & zonetarif & _
                             " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
            Else
                requete = "select * from prixprest" & posteuro & " where specia=" & specia & " and zonetarif=0 and prestation=" & Chr(34) & Trim(prestation) & Chr(34) & _
                    " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
            End If
            resset1.Close()
            resset1 = Nothing
            resset1 = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
        End If
        ' conventionnel-zone standard , Si pas de prix pour cette specia : tarif général
        If resset1.EOF And resset1.BOF Then
            ' Next, the general speciality 0 is tried in the requested zone.
            requete = "select * from prixprest" & posteuro & " where specia=0 and zonetarif=" & zonetarif & " and prestation=" & Chr(34) & Trim(prestation) & Chr(34) & _
           " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
            resset1.Close()
            resset1 = Nothing
            resset1 = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
        End If
        ' conventionnel-zone standard , Si pas de prix pour cette specia ni cette zone  : tarif général avec date à caval
        If resset1.EOF And resset1.BOF Then
            ' Last dated attempt: speciality 0 and zone 0.
            requete = "select * from prixprest" & posteuro & " where specia=0 and zonetarif=0 and prestation=" & Chr(34) & Trim(prestation) & Chr(34) & _
           " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
            resset1.Close()
            resset1 = Nothing
            resset1 = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
        End If
        If resset1.EOF And resset1.BOF Then ' toujours pas 
            prixprest = 0
            majonuit = 0
            majodjf = 0
            ' Reads every undated general row, latest finvalid first, only to choose the error
            ' code. The price and surcharges have already been zeroed.
            requete = "select * from prixprest" & posteuro & " where specia=0 and zonetarif=0 and prestation=" & Chr(34) & Trim(prestation) & Chr(34) & " order by finvalid desc"


            resset1.Close()
            resset1 = Nothing

            resset1 = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
            If resset1.EOF And resset1.BOF Then
                liretarifss = -14
            Else
                ' If the most recent row ended before datebase, the act date is after every
                ' validity period, so the result is -22. Any other case is -14.
                If resset1.Fields("finvalid").Value < datebase Then
                    liretarifss = -22
                Else
                    liretarifss = -14

                End If

            End If

        Else
            resset1.MoveFirst()
            ' The convention decides which price column is read. The first row of the snapshot is
            ' used.
            Select Case convention
                Case 1, 2, 3
                    prixprest = resset1.Fields("prixconv").Value
                    majonuit = resset1.Fields("Majornuit").Value
                    majodjf = resset1.Fields("Majordjf").Value
                    resset1.Close()
                    resset1 = Nothing
                    Exit Function

                Case 0
                    prixprest = resset1.Fields("prixauto").Value
                    majonuit = resset1.Fields("Majornuit").Value
                    majodjf = resset1.Fields("Majordjf").Value
                    resset1.Close()
                    resset1 = Nothing
                    Exit Function

                Case Else

                    liretarifss = -17
                    Exit Function

            End Select
        End If

        resset1.Close()
        resset1 = Nothing


    End Function


    Function traitB11(ByRef datebase11 As Date, ByRef speciaB11 As Object, ByRef conventB11 As Object, ByRef prestaB11 As Object, ByRef zontarifB11 As Object, ByRef MajoB11 As Object) As Short

        ' The literal 0 arguments are passed ByRef as temporaries, so only the Majordjf value
        ' reaches MajoB11.
        traitB11 = liretarifss(datebase11, speciaB11, conventB11, zontarifB11, prestaB11, 0, MajoB11, 0)
    End Function

    ''' <summary>
    ''' Picks the "F" complement surcharge. A flat type takes the table value. A percentage type
    ''' takes the larger of the 5% amount and the table value, capped at 8 × unit price.
    ''' </summary>
    Function traitB12(ByRef prixuB2, ByRef natmajB6, ByRef MajoB10, ByRef MajoB11, ByRef MajoB12) As Short
        If natmajB6 = "F" Then
            MajoB12 = MajoB11
            traitB12 = 1
            Exit Function
        End If
        If natmajB6 = "P" Then ' chemin majo%
            If MajoB10 <= MajoB11 Then
                MajoB12 = MajoB11
                traitB12 = 1
                Exit Function
            End If
            ' For example, price 10, MajoB10 10 and MajoB11 8 give 10, because 10 > 8 and 10 < 80.
            ' With MajoB10 at 100, the cap of 80 applies.
            If MajoB10 < prixuB2 * 8 Then
                MajoB12 = MajoB10
                traitB12 = 1
                Exit Function
            Else
                MajoB12 = prixuB2 * 8
                If MajoB12 < MajoB11 Then
                    MajoB12 = MajoB11
                    traitB12 = 1
                    Exit Function
                End If
            End If
        End If
        traitB12 = 0
    End Function


    ''' <summary>
    ''' For example, qte 2, coefficient 1.5, price 10 and surcharge 3 give 33. A fee of 30 yields a
    ''' base of 30, while a fee of 0 or 40 yields 33.
    ''' </summary>
    Function traitB13(ByRef coef13 As Object, ByRef prixuB2 As Double, ByRef qte13 As Object, ByRef honorB13 As Object, ByRef Majofin As Object, ByRef base13 As Object) As Short
        Dim baseaux As Double
        baseaux = qte13 * coef13 * prixuB2 + Majofin
        ' A zero fee is treated as absent, so the computed amount is used.
        If honorB13 < baseaux And honorB13 <> 0 Then
            base13 = honorB13
            traitB13 = 1
            Exit Function
        Else
            base13 = baseaux
            traitB13 = 1

            Exit Function
        End If

    End Function
    ''' <summary>
    ''' Reads the table price for the "A" and "AM" codes, adds the surcharge, and keeps the smaller
    ''' of that total and the fee charged.
    ''' </summary>
    Function traitB14(ByRef datebase14 As Object, ByRef speciaB14 As Object, ByRef conventB14 As Object, ByRef prestaB14 As Object, ByRef zontarifB14 As Object, ByRef prixuB14 As Double, ByRef honorB14 As Object, ByRef Majofin As Object, ByRef baseB14 As Object) As Short
        Dim prix As Single
        traitB14 = liretarifss(datebase14, speciaB14, conventB14, zontarifB14, prestaB14, prix, 0, 0)
        If traitB14 < 0 Then
            Exit Function
        End If
        prix = prix + Majofin
        ' No exception is made for a zero fee here: a fee of 0 gives a base of 0.
        If prix < honorB14 Then
            baseB14 = prix
            traitB14 = 1
        Else
            baseB14 = honorB14
            traitB14 = 1
        End If
    End Function

    ''' <summary>
    ''' Uses the last-prestation date for SPR, SC and TO under specialities 19 and 36, and for PRO,
    ''' SCM and ORT under speciality 18. Other codes use the act date. Other specialities leave
    ''' datebase as it was.
    ''' </summary>
    Function traitB1bis(ByRef datacte, ByRef datderpres, ByRef datebase, ByRef spezia, ByRef Prestation) As Object

        Select Case spezia
            Case 19, 36

                If Prestation = "SPR" Or Prestation = "SC" Or Prestation = "TO" Then
                    datebase = datderpres
                Else
                    datebase = datacte
                End If

            Case 18
                If Prestation = "PRO" Or Prestation = "SCM" Or Prestation = "ORT" Then
                    datebase = datderpres
                Else
                    datebase = datacte
                End If

            Case Else

        End Select
        traitB1bis = CShort(1)

    End Function
    ''' <summary>
    ''' Loads the unit price for the date, speciality, convention and zone into prixuB2. The
    ''' surcharges read alongside it are discarded.
    ''' </summary>
    Function traitB2(ByVal datebase2 As Date, ByVal speciab2 As Integer, ByRef conventB2 As Integer, ByVal prestab2 As String, ByVal zontarifb2 As Integer, ByRef prixuB2 As Double) As Short
        Dim honor As Single
        Dim majodjf As Single
        Dim majonuit As Single
        Dim conv As Integer

        ' The convention goes through a local, so liretarifss cannot change the caller's value.
        conv = conventB2
        honor = prixuB2

        traitB2 = liretarifss(datebase2, speciab2, conv, zontarifb2, prestab2, honor, majodjf, majonuit)
        prixuB2 = honor

    End Function

    ''' <summary>
    ''' Chooses the FTN or FTR amount from APPAREILS for the device class, then keeps the smaller of
    ''' that amount and the fee charged. When no row matches, FTN stays 0, so any positive fee gives
    ''' a base of 0.
    ''' </summary>
    Function traitB4(ByRef datinstalB4, ByRef clasaparB4, ByRef zonimplanB4, ByRef numexamB4, ByRef honorB4, ByRef baseB4) As Short
        Dim requete As String
        Dim FTN As Double


        ' An install date before 1894 is handled by class alone. Here the choice is FTN when
        ' DateDiff gives fewer than 7 years up to now, and FTR otherwise.
        If datinstalB4 < #1/1/1894# Then ' date d'installation inconnue 
            requete = " select * from APPAREILS where classe = '" & Replace(Trim(clasaparB4), "'", "''") & "'"
            snapsca = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
            If (snapsca.EOF And snapsca.BOF) = False Then
                snapsca.MoveFirst()

                If DateDiff(DateInterval.Year, datinstalB4, Now) < 7 Then
                    FTN = snapsca.Fields("FTN").Value
                Else
                    FTN = snapsca.Fields("FTR").Value
                End If
            End If
        Else    ' date d'installation connue
            ' With a known install date, the class and the zone both filter the row. Single quotes
            ' are doubled to fit the SQL literal.
            requete = " select * from APPAREILS where classe = '" & Replace(Trim(clasaparB4), "'", "''") & "'" & _
            "AND zone = '" & Replace(Trim(zonimplanB4), "'", "''") & "'"
            snapsca = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
            If (snapsca.EOF And snapsca.BOF) = False Then
                snapsca.MoveFirst()

                ' An exam number above the row's seuil switches to FTR. For example, seuil 100 and
                ' exam 101 give FTR, and exam 100 gives FTN.
                If numexamB4 > snapsca.Fields("seuil").Value Then
                    FTN = snapsca.Fields("FTR").Value
                Else
                    FTN = snapsca.Fields("FTN").Value
                End If
            End If
        End If

        snapsca.Close()
        snapsca = Nothing

        If FTN < honorB4 Then
            baseB4 = FTN
            traitB4 = 1

        Else
            baseB4 = honorB4
            traitB4 = 1
        End If

    End Function

    ''' <summary>
    ''' Queries by class first. An exam number above seuil takes FTR from that row. Otherwise, the
    ''' query is repeated with the zone to read FTN. The result is capped by the fee charged, as in
    ''' traitB4.
    ''' </summary>
    Function traitB5(ByRef datinstalB5, ByRef clasaparB5, ByRef zonimplanB5, ByRef numexamB5, ByRef honorB5, ByRef baseB5) As Short
        Dim requete As String
        Dim FTN As Double
        'code xray=675,code irm=701
        requete = " select * from APPAREILS where classe = '" & Replace(Trim(clasaparB5), "'", "''") & "'"
        snapirm = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
        If (snapirm.EOF And snapirm.BOF) = False Then
            snapirm.MoveFirst()

            If numexamB5 > snapirm.Fields("seuil").Value Then
                FTN = snapirm.Fields("FTR").Value
            Else
                ' The first snapshot is closed before being replaced, so one recordset stays open
                ' at a time.
                requete = " select * from APPAREILS where classe = '" & Replace(Trim(clasaparB5), "'", "''") & "'" & _
                "AND zone = '" & Replace(Trim(zonimplanB5), "'", "''") & "'"
                snapirm.Close()
                snapirm = Nothing
                snapirm = bdd.OpenRecordset(requete, RecordsetTypeEnum.dbOpenSnapshot)
                If (snapirm.EOF And snapirm.BOF) = False Then
                    snapirm.MoveFirst()

                    FTN = snapirm.Fields("FTN").Value
                End If
            End If

        End If

        snapirm.Close()
        snapirm = Nothing

        If FTN < honorB5 Then
            baseB5 = FTN
            traitB5 = 1

        Else
            baseB5 = honorB5
            traitB5 = 1
        End If

    End Function


    ''' <summary>
    ''' Sets the surcharge type. The first list of codes is always flat ("F"). The second list is
    ''' percentage ("P") from coefficient 15 upward. Any other code is flat.
    ''' </summary>
    Function traitB6(ByRef speciaB6, ByRef prestaB6, ByRef coef6, ByRef prestacompl6, ByRef natmajB6) As Short
        Select Case prestaB6
            Case "V", "VS", "VNP", "C", "CS", "CNP", "A", "AM", "SFI"
                natmajB6 = "F"
            Case "K", "KA", "KC", "KE", "Z", "ZN", "D", "DC", "SC", "SCM", "SF"


                ' For example, "K" with coefficient 14 gives "F", and with coefficient 20 gives
                ' "P".
                If coef6 < 15 Then
                    natmajB6 = "F"
                Else
                    natmajB6 = "P"
                End If

            Case Else
                natmajB6 = "F"

        End Select
        traitB6 = 1
    End Function

    ''' <summary>
    ''' Only the type is set here, with no coefficient test, which is why the auxiliary route always
    ''' uses the table surcharge.
    ''' </summary>
    Function traitB6bis(ByRef prestaB6b, ByRef prestacompl6b, ByRef natmajB6bis) As Short
        traitB6bis = 0
        If prestacompl6b = "N" Or prestacompl6b = "F" Then
            natmajB6bis = "F"
            traitB6bis = 1
            Exit Function

        End If


    End Function
    ''' <summary>
    ''' Returns 10% of coefficient × unit price. For example, coefficient 20 and price 10 give 20.
    ''' </summary>
    Function traitB7(ByRef coef7, ByRef prixuB2, ByRef majob7) As Short
        majob7 = coef7 * 10 * prixuB2 / 100

        traitB7 = 1
    End Function


    ''' <summary>
    ''' The table value is passed in the last slot, so majob8 receives Majornuit. The literal 0
    ''' arguments are discarded temporaries.
    ''' </summary>
    Function traitB8(ByRef datebase8, ByRef speciaB8, ByRef conventB8, ByRef prestaB8, ByRef zontarifB8, ByRef majob8) As Short

        traitB8 = liretarifss(datebase8, speciaB8, conventB8, zontarifB8, prestaB8, 0, 0, majob8)


    End Function

    ''' <summary>
    ''' Picks the "N" complement surcharge. A flat type takes the table value. A percentage type
    ''' takes the larger of the 10% amount and the table value, capped at 15 × unit price.
    ''' </summary>
    Function traitB9(ByRef prixuB2, ByRef natmajB6, ByRef majob7, ByRef majob8, ByRef MajoB9) As Short


        traitB9 = 0
        If natmajB6 = "F" Then

            MajoB9 = majob8
            traitB9 = 1
            Exit Function
        End If
        If natmajB6 = "P" Then ' chemin majo%
            If majob7 <= majob8 Then
                MajoB9 = majob8
                traitB9 = 1
                Exit Function
            End If
            ' For example, price 10, majob7 20 and majob8 15 give 20. With majob7 at 200, the cap
            ' of 150 applies.
            If majob7 < prixuB2 * 15 Then
                MajoB9 = majob7
                traitB9 = 1
                Exit Function
            Else
                MajoB9 = prixuB2 * 15
                traitB9 = 1
                Exit Function
            End If
        End If

    End Function

End Module
