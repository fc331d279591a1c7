' Computes the reimbursement base of a billed health-care line and the surcharge added to it,
' returning 1 or 0 on success or a negative error code. baseremb validates the inputs, may
' override the tariff zone from INI settings, then dispatches on the one-letter code typrof1 to
' baserembpres, to baserembaux, or to a direct copy of the honorarium. Those routines pick the
' reference date and read prices and surcharges from the prixprest table through liretarifss, or
' equipment fees from the APPAREILS table. They finish in traitB13, traitB14, traitB4 or traitB5,
' which limit the computed amount by the billed fee. Results travel back through ByRef parameters,
' and the module-level resul holds each intermediate status until it is checked.
Option Compare Text

Imports DAO
Module Mbaseremb

    ''' <summary>
    ''' Recordset opened by traitB4 on APPAREILS; it is closed and set to Nothing before traitB4
    ''' returns.
    ''' </summary>
    Public snapsca As DAO.Recordset

    ''' <summary>
    ''' Plays the same role for traitB5.
    ''' </summary>
    Public snapirm As DAO.Recordset
    Public snapcle As DAO.Recordset

    'Autre
    Public resul As Short

    ''' <summary>
    ''' Returns the first failed check's code (-6 speciality, -17 convention, -16 honorarium, -19
    ''' quantity, -20 coefficient, -13 empty zone, -2 unknown typrof1) or the status of the routine
    ''' it dispatches to. base1 and majorfin carry the base and surcharge back. Most parameters are
    ''' ByRef, so values can come back changed; for instance prixuni1 receives the tariff price that
    ''' traitB2 reads.
    ''' </summary>
    Public Function baseremb(ByRef dateact1 As Object, ByRef datderpreta1 As Object, ByRef datbas1 As Object, ByRef datinstal1 As Object, ByRef typrof1 As Object, ByRef speciaps1 As Object, ByRef codconvent1 As Object, ByRef codpresta1 As Object, ByRef coefK1 As Object, _
 ByRef cprestacompl1 As Object, ByRef clasapar1 As Object, ByVal zonetarif1 As Object, ByRef zonimplant1 As Object, ByRef numexam1 As Object, ByRef prixuni1 As Double, ByRef qte1 As Object, ByRef monthono1 As Object, ByRef natmajo1 As Object, ByRef majorfin As Object, ByRef base1 As Object, ByRef denombrement1 As Object) As Short

        Dim Majop7, Majop8, Majop9, Majop10, Majop11, Majop12 As Single

        ' A zero count is treated as one, so the "A" branch's qte1 * denombrement1 never zeroes
        ' the quantity: qte1 2 with denombrement1 0 gives 2, and with denombrement1 3 gives 6.
        If denombrement1 = 0 Then denombrement1 = 1


        ' Reset because majorfin travels ByRef down to the surcharge routines, and paths that
        ' compute no surcharge (an empty complement code, or speciality 27 in baserembaux) must
        ' leave it at zero.
        majorfin = 0


        ' The code is copied into a String for typenomenclature and written back afterwards, so
        ' any change that call makes to it reaches the caller.
        Dim cle1 As String
        cle1 = codpresta1
        Dim typeno As String
        typeno = typenomenclature(cle1)
        codpresta1 = cle1

        ' For LPP codes the caller's base1 is kept, because baserembaux uses it as the amount and
        ' unit price; every other code starts from a zero base.
        If typeno <> "LPP" Then
            base1 = 0


        End If


        ' OrElse keeps the numeric comparisons from running on a non-numeric value; the speciality
        ' must be numeric, non-zero and at most 80.
        If Not IsNumeric(speciaps1) OrElse (speciaps1 = 0 Or speciaps1 > 80) Then
            baseremb = -6
            Exit Function
        End If

        If Not IsNumeric(speciaps1) Then
            baseremb = -6
            Exit Function
        End If

        If Not IsNumeric(codconvent1) Then
            baseremb = -17
            Exit Function
        End If

        ' Only conventions 0 to 3 pass; liretarifss relies on this to choose prixauto for 0 and
        ' prixconv for 1, 2 and 3.
        If codconvent1 <> 0 And codconvent1 <> 1 And codconvent1 <> 2 And _
           codconvent1 <> 3 Then
            baseremb = -17
            Exit Function
        End If


        'controle
        If Not IsNumeric(monthono1) Then
            baseremb = -16
            Exit Function

        End If

        If Not IsNumeric(qte1) Then
            baseremb = -19
            Exit Function

        End If

        If Not IsNumeric(coefK1) Then
            baseremb = -20
            Exit Function
        End If
        'ajout D2006
        If zonetarif1 = "" Then
            baseremb = -13 'code erreur zone tarif incorrecte
            Exit Function
        End If

        'gestion Antilles
        Dim rep2 As Short
        Dim cle As String
        Dim cle2 As String

        cle = "general"
        cle2 = "tarifOM"
        ' GetPrivateProfileint reads an integer key from section general of the file named by
        ' tcecini, returning 0 when the key is absent; only tarifOM = 1 enables the three zone
        ' overrides below.
        rep2 = GetPrivateProfileint(cle, cle2, 0, tcecini)

        ' The keys are read in order and each one set to 1 replaces the zone, so when several are
        ' set the last, tarifmayotte with 96, wins. zonetarif1 is ByVal, so the override stays
        ' inside this call. Zones above 90 take the convention-free fallback in liretarifss.
        If rep2 = 1 Then
            cle = "general"
            cle2 = "tarifantilles"
            rep2 = GetPrivateProfileint(cle, cle2, 0, tcecini)
            If rep2 = 1 Then zonetarif1 = 98
            cle = "general"
            cle2 = "tarifguyanereunion"
            rep2 = GetPrivateProfileint(cle, cle2, 0, tcecini)
            If rep2 = 1 Then zonetarif1 = 97
            cle = "general"
            cle2 = "tarifmayotte"
            rep2 = GetPrivateProfileint(cle, cle2, 0, tcecini)
            If rep2 = 1 Then zonetarif1 = 96
        End If



        ' "A" and "B" both go to baserembaux, but only "A" multiplies the quantity by
        ' denombrement1.
        Select Case typrof1


            Case "R"
                ' The Majop locals only receive the intermediate surcharges of majoration; only
                ' majorfin and base1 reach the caller.
                baseremb = baserembpres(dateact1, datderpreta1, datbas1, datinstal1, typrof1, speciaps1, codconvent1, codpresta1, coefK1, cprestacompl1, clasapar1, zonetarif1, zonimplant1, numexam1, prixuni1, qte1, monthono1, natmajo1, Majop7, Majop8, Majop9, Majop10, Majop11, Majop12, majorfin, base1)

                'traitement des actes
            Case "A"
                'Calcul du coef pour les actes

                baseremb = baserembaux(dateact1, datbas1, speciaps1, codconvent1, codpresta1, coefK1, cprestacompl1, zonetarif1, prixuni1, qte1 * denombrement1, monthono1, natmajo1, Majop8, Majop11, majorfin, base1)

                'traitement des honoaire
            Case "H"
                ' The honorarium itself becomes the base, with no tariff lookup and no limit
                ' applied.
                base1 = monthono1
                baseremb = 1

            Case "B"
                'controle sur majoration et prixunitaire

                baseremb = baserembaux(dateact1, datbas1, speciaps1, codconvent1, codpresta1, coefK1, cprestacompl1, zonetarif1, prixuni1, qte1, monthono1, natmajo1, Majop8, Majop11, majorfin, base1)

            Case Else
                baseremb = -2

        End Select
    End Function

    ''' <summary>
    ''' Computes the base for "A" and "B" lines. It dates the lookup by the act, then reads the
    ''' tariff price into prixuaux. ATD and ATL take the honorarium as base. LPP uses baseaux, or
    ''' the honorarium when baseaux is zero, as both base and unit price. For speciality 27 no
    ''' surcharge is looked up; otherwise complement "N" adds the Majornuit surcharge and "F" the
    ''' Majordjf one before traitB13. Returns a negative status from a failed step, 1 on the ATD/ATL
    ''' and LPP exits, and otherwise the 0 set at entry.
    ''' </summary>
    Public Function baserembaux(ByRef datactaux As Object, ByRef datebaseaux As Object, _
                                ByRef speciaux As Object, ByRef conventaux As Object, ByRef prestaux As Object, ByRef coefaux As Object, _
                                ByRef prestacomplaux As Object, ByRef zontarifaux As Object, ByRef prixuaux As Double, ByRef qteaux As Object, _
                                ByRef monthonoaux As Object, ByRef natmajaux As Object, _
                                ByRef Majo8 As Object, ByRef Majo11 As Object, _
                                ByRef Majofin As Object, ByRef baseaux As Object) As Object

        baserembaux = 0

        ' traitB1 copies the act date into datebaseaux, which then dates every tariff lookup
        ' below.
        resul = traitB1(datactaux, datebaseaux)
        If resul < 0 Then
            baserembaux = resul
            Exit Function
        End If

        ' Runs before the ATD/ATL and LPP exits, so a code absent from prixprest fails with -14 or
        ' -22 even when its price goes unused.
        resul = traitB2(datebaseaux, speciaux, conventaux, prestaux, zontarifaux, prixuaux)
        If resul < 0 Then
            baserembaux = resul
            Exit Function
        End If


        If prestaux = "ATD" Or prestaux = "ATL" Then
            baserembaux = CShort(1)
            baseaux = monthonoaux
            Exit Function
        End If

        Dim typeno As String


        typeno = typenomenclature(prestaux)

        If typeno = "LPP" Then
            If baseaux = 0 Then
                baseaux = monthonoaux
            End If
            ' Writing the base into the ByRef unit price makes the caller's prixuni1 show the LPP
            ' amount.
            prixuaux = baseaux
            baserembaux = CShort(1)   'success de traitement
            Exit Function
        End If


        'ATTENTION pour le moment pas de traitement de forfait si c'est un exam complémentaire associé à une specialité 27
        If speciaux = 27 Then
        Else
            '****************




            resul = traitB6bis(prestaux, prestacomplaux, natmajaux)
            ' traitB6bis sets the nature to "F" for complement codes N and F; its status is then
            ' checked like every other step.
            If resul < 0 Then
                baserembaux = resul
                Exit Function
            End If

            Select Case prestacomplaux
                Case ""
                Case "N"
                    resul = traitB8(datebaseaux, speciaux, conventaux, prestaux, zontarifaux, Majo8)
                    ' arrondi1 is applied before the status check, so Majofin is updated even when
                    ' the lookup failed.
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

                ' Any complement code other than empty, N or F ends with -15.
                Case Else
                    baserembaux = CShort(-15)
                    Exit Function

            End Select
        End If


        ' The base is quantity × coefficient × unit price plus the surcharge, replaced by a
        ' smaller non-zero honorarium.
        resul = traitB13(coefaux, prixuaux, qteaux, monthonoaux, Majofin, baseaux)
        If resul < 0 Then
            baserembaux = resul
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Computes the base for "R" lines. It chooses the reference date and handles two equipment-fee
    ''' cases straight from APPAREILS. Otherwise it reads the tariff unit price, computes the
    ''' surcharge for the complement code, and finishes in traitB14 for codes A and AM or traitB13
    ''' for the rest. Returns the first negative status or the status of the final routine.
    ''' </summary>
    Public Function baserembpres(ByRef dateact As Object, ByRef datderpresta As Object, ByRef datbas As Object, ByRef datinstal As Object, ByRef profsant As Object, ByRef speciaps As Object, ByRef codconvent As Object, ByRef codpresta As Object, ByRef coefK As Object, ByRef cprestacompl As Object, _
  ByRef clasapar As Object, ByRef zonetarif As Object, ByRef zonimplant As Object, ByRef numexam As Object, ByRef prixuni As Double, ByRef qte As Object, ByRef monthono As Object, ByRef natmajo As Object, _
   ByRef Majop7 As Object, ByRef Majop8 As Object, _
   ByRef Majop9 As Object, ByRef Majop10 As Object, ByRef Majop11 As Object, ByRef Majop12 As Object, ByRef Majopfin As Object, ByRef basepres As Object) As Short

        ' And binds tighter than Or, so traitB1bis is used only for specialities 18, 19 and 36
        ' when soinsdentaires is true. traitB1bis can date the lookup by the last service instead
        ' of the act; every other case dates it by the act.
        If speciaps <> 18 And speciaps <> 19 And speciaps <> 36 Or Not soinsdentaires Then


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

        ' Specialities 6 and 76 with code 035 or 753 take their fee from APPAREILS through traitB4
        ' or traitB5 and return at once, skipping the tariff and surcharge steps.
        If (speciaps = 6 Or speciaps = 76) And (codpresta = "035" Or codpresta = "753") Then
            If codpresta = "035" Then
                baserembpres = traitB4(datinstal, clasapar, zonimplant, numexam, monthono, basepres)
                Exit Function
            End If
            If codpresta = "753" Then
                baserembpres = traitB5(datinstal, clasapar, zonimplant, numexam, monthono, basepres)
                Exit Function
            End If

        End If

        ' A and AM skip this lookup because traitB14 reads their price itself.
        If codpresta <> "A" And codpresta <> "AM" Then
            resul = traitB2(datbas, speciaps, codconvent, codpresta, zonetarif, prixuni)
            If resul < 0 Then
                baserembpres = resul
                Exit Function
            End If
        End If

        ' ATD and ATL take the honorarium as base only after the price lookup, so they still need
        ' a matching tariff row.
        If codpresta = "ATD" Or codpresta = "ATL" Then
            baserembpres = 1
            basepres = monthono
            Exit Function

        End If

        ' N, F and empty go through majoration, which leaves the surcharge at its incoming zero
        ' for an empty code. U takes the value held in complementprestationurgence, and any other
        ' code returns -15.
        If cprestacompl = "N" Or cprestacompl = "F" Or cprestacompl = "" Then


            resul = majoration(datbas, speciaps, codconvent, codpresta, coefK, cprestacompl, zonetarif, prixuni, natmajo, Majop7, Majop8, Majop9, Majop10, Majop11, Majop12, Majopfin)
            If resul < 0 Then
                baserembpres = resul
                Exit Function
            End If

        Else
            If cprestacompl = "U" Then
                Majopfin = complementprestationurgence
            Else

                baserembpres = -15

                Exit Function
            End If

        End If

        ' traitB14 adds the surcharge to the tariff price alone; traitB13 first multiplies the
        ' price by quantity and coefficient.
        If codpresta = "A" Or codpresta = "AM" Then
            baserembpres = traitB14(datbas, speciaps, codconvent, codpresta, zonetarif, prixuni, monthono, Majopfin, basepres)
        Else
            baserembpres = traitB13(coefK, prixuni, qte, monthono, Majopfin, basepres)

        End If



    End Function




    ''' <summary>
    ''' Sets the final surcharge Majofin. traitB6 gives the code nature "F" or "P". For complement
    ''' N, the candidates are 10% of coefficient × price (traitB7) and the Majornuit tariff
    ''' (traitB8), combined by traitB9. For complement F, they are 5% (traitB10) and the Majordjf
    ''' tariff (traitB11), combined by traitB12. With nature "F" only the tariff amount is read.
    ''' Other complement codes leave Majofin unchanged.
    ''' </summary>
    Public Function majoration(ByRef mdatebase As Object, ByRef mspecia As Object, ByRef mconvent As Object, ByRef mpresta As Object, ByRef mcoef As Object, ByRef mprestacompl As Object, ByRef mzontarif As Object, ByRef prixumaj As Double, ByRef natmaj As Object, _
 ByRef majob7 As Object, ByRef majob8 As Object, ByRef MajoB9 As Object, ByRef MajoB10 As Object, ByRef MajoB11 As Object, ByRef MajoB12 As Object, ByRef Majofin As Object) As Object

        majoration = 0

        'contrôle du type de prestation

        resul = traitB6(mspecia, mpresta, mcoef, mprestacompl, natmaj)
        If resul < 0 Then
            majoration = resul
            Exit Function
        End If

        If mprestacompl = "N" Then


            Select Case natmaj
                Case "P"
                    Dim resul7 As Short
                    resul7 = 0
                    ' prixumaj is the tariff price that traitB2 already wrote into the caller's
                    ' prixuni.
                    resul7 = traitB7(mcoef, prixumaj, majob7)
                    Dim resul8 As Short
                    resul8 = 0

                    resul8 = traitB8(mdatebase, mspecia, mconvent, mpresta, mzontarif, majob8)
                    If resul8 < 0 Then
                        majoration = resul8
                        Exit Function
                    End If
                Case "F"
                    resul = traitB8(mdatebase, mspecia, mconvent, mpresta, mzontarif, majob8)
                    If resul < 0 Then
                        majoration = resul
                        Exit Function
                    End If
            End Select

            resul = traitB9(prixumaj, natmaj, majob7, majob8, MajoB9)

            ' With nature "F" majob7 is never computed, and traitB9 uses majob8 alone.
            Majofin = MajoB9


        End If

        If mprestacompl = "F" Then


            Select Case natmaj
                Case "P"
                    Dim resul10 As Short
                    resul10 = 0

                    resul10 = traitB10(mcoef, prixumaj, MajoB10)
                    Dim resul11 As Short
                    resul11 = 0

                    resul11 = traitB11(mdatebase, mspecia, mconvent, mpresta, mzontarif, MajoB11)
                    If resul11 < 0 Then
                        majoration = resul11
                        Exit Function
                    End If
                Case "F"
                    resul = traitB11(mdatebase, mspecia, mconvent, mpresta, mzontarif, MajoB11)
                    If resul < 0 Then
                        majoration = resul
                        Exit Function
                    End If
            End Select

            resul = traitB12(prixumaj, natmaj, MajoB10, MajoB11, MajoB12)


            Majofin = MajoB12
        End If


    End Function

    ''' <summary>
    ''' Returns 5 percent of coefficient × unit price; coefficient 20 and price 10 give 20 × 5 × 10
    ''' / 100 = 10. Always returns 1.
    ''' </summary>
    Public Function traitB10(ByRef coef10 As Object, ByRef prixuB2 As Object, ByRef MajoB10 As Object) As Short
        'calcul de la majoration

        MajoB10 = (((coef10 * 5) * prixuB2) / 100)

        '**************************************

        traitB10 = 1

    End Function

    ''' <summary>
    ''' Reads one prixprest row valid on datebase, widening the search step by step. It tries exact
    ''' speciality, convention and zone first. Next, for zones above 90 it drops the convention; for
    ''' other zones it uses zone 0 with any convention. Then it tries speciality 0 in the zone, then
    ''' speciality 0 with zone 0. If all fail, the outputs are zeroed and the status is -22 or -14.
    ''' Returns 1 on success.
    ''' </summary>
    Public Function liretarifss(ByVal datebase As Date, ByVal specia As Integer, ByVal convention As Integer, ByVal zonetarif As Integer, ByVal prestation As String, ByRef prixprest As Single, ByRef majodjf As Single, ByRef majonuit As Single) As Integer
        Dim chaine As String
        Dim snap As Recordset


        liretarifss = 1 'par défaut
        ' Double quotes are doubled so the code stays one valid quoted literal inside the SQL
        ' text.
        prestation = Replace(prestation, """", """""")
        ' Dates go in as #MM/dd/yyyy# because Jet SQL reads date literals in US order whatever the
        ' locale; posteuro is appended to the table name.
        chaine = "select * from prixprest" & posteuro & " where specia=" & specia & " and prestation=" & """" & prestation & """" & " and zonetarif=" & zonetarif & "  and convention = " & convention & " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
        snap = bdd.OpenRecordset(chaine, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' EOF and BOF both true means the snapshot holds no rows.
        If snap.EOF And snap.BOF Then
            If zonetarif > 90 Then
                chaine = "select * from prixprest" & posteuro & " where specia=" & specia & " and prestation=" & """" & Trim(prestation) & """" & " and zonetarif=" & zonetarif & " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
            Else
                chaine = "select * from prixprest" & posteuro & " where specia=" & specia & " and zonetarif=0" & " and prestation=" & """" & Trim(prestation) & """" & " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
            End If
            snap.Close()
            snap = Nothing
            snap = bdd.OpenRecordset(chaine, DAO.RecordsetTypeEnum.dbOpenSnapshot)


        End If


        If snap.EOF And snap.BOF Then

            chaine = "select * from prixprest" & posteuro & " where specia=0 and zonetarif=" & zonetarif & " and prestation=" & """" & Trim(prestation) & """" & " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
            snap.Close()
            snap = Nothing
            snap = bdd.OpenRecordset(chaine, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        End If

        If snap.EOF And snap.BOF Then

            chaine = "select * from prixprest" & posteuro & " where specia=0 and zonetarif=0 and prestation=" & """" & Trim(prestation) & """" & " AND debutvalid <= #" & Format(datebase, "MM/dd/yyyy") & "# and finvalid >= #" & Format(datebase, "MM/dd/yyyy") & "#"
            snap.Close()
            snap = Nothing
            snap = bdd.OpenRecordset(chaine, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        End If

        If snap.EOF And snap.BOF Then
            prixprest = 0
            majonuit = 0
            majodjf = 0
            chaine = "select * from prixprest" & posteuro & " where specia=0 and zonetarif=0 and prestation=" & """" & Trim(prestation) & """" & " order by finvalid desc"
            snap.Close()
            snap = Nothing
            snap = bdd.OpenRecordset(chaine, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If snap.EOF And snap.BOF Then
                liretarifss = -14
            Else
                ' Rows are sorted by finvalid descending, so the first one is the newest. If it
                ' ended before datebase the result is -22. If it ends later, the earlier
                ' date-filtered queries missed it only because it starts after datebase, which
                ' gives -14.
                If snap.Fields("finvalid").Value < datebase Then
                    liretarifss = -22
                Else
                    liretarifss = -14
                End If
            End If

            GoTo trait1

        End If

        ' When several rows match, only the first one is used.
        snap.MoveFirst()
        ' Convention 0 reads prixauto and 1 to 3 read prixconv; both read Majornuit and Majordjf
        ' from the same row.
        Select Case convention

            Case 1, 2, 3

                prixprest = snap.Fields("prixconv").Value
                majonuit = snap.Fields("Majornuit").Value
                majodjf = snap.Fields("Majordjf").Value
                snap.Close()
                snap = Nothing
                Exit Function

            Case 0

                prixprest = snap.Fields("prixauto").Value
                majonuit = snap.Fields("Majornuit").Value
                majodjf = snap.Fields("Majordjf").Value
                snap.Close()
                snap = Nothing
                Exit Function

            Case Else
                liretarifss = -17
                Exit Function

        End Select



' Reached only from the path where every query came back empty.
trait1:
        snap.Close()
        snap = Nothing
    End Function

    ''' <summary>
    ''' Converts its arguments to typed locals and calls liretarifss. Only the Majordjf surcharge is
    ''' kept, in MajoB11; the price and the night surcharge are discarded. Returns the lookup
    ''' status.
    ''' </summary>
    Public Function traitB11(ByRef datebase11 As Date, ByRef speciaB11, ByRef conventB11, ByRef prestaB11, ByRef zontarifB11, ByRef MajoB11) As Short
        Dim resulB11 As Short
        Dim datebase2 As Date
        Dim speciab As Integer
        Dim conventab As Integer
        Dim zonetarifab As Integer
        Dim prestabas As String
        Dim prixuB2 As Single
        datebase2 = datebase11
        speciab = speciaB11
        conventab = conventB11
        zonetarifab = zontarifB11
        prestabas = prestaB11
        'appel du calcul de Tarif Majoration
        prixuB2 = 0
        resulB11 = liretarifss(datebase2, speciab, conventab, zonetarifab, prestabas, prixuB2, MajoB11, 0)

        '**************************************

traitB11Exit:
        traitB11 = resulB11

    End Function

    ''' <summary>
    ''' For nature "F" the result is the tariff amount MajoB11. For "P" it is MajoB11 when that is
    ''' at least MajoB10; otherwise MajoB10 limited to 8 × unit price, with MajoB11 restored if the
    ''' limit falls below it. With price 10, MajoB10 100 and MajoB11 30, the limit 80 applies, and
    ''' 80 ≥ 30 leaves 80.
    ''' </summary>
    Public Function traitB12(ByRef prixuB2 As Object, ByRef natmajB6 As Object, ByRef MajoB10 As Object, ByRef MajoB11 As Object, ByRef MajoB12 As Object) As Short

        If natmajB6 = "F" Then
            MajoB12 = MajoB11
            traitB12 = 1
        Else
            If natmajB6 = "P" Then


                If MajoB10 <= MajoB11 Then
                    MajoB12 = MajoB11

                    traitB12 = 1


                Else


                    If MajoB10 < (prixuB2 * 8) Then
                        MajoB12 = MajoB10
                        traitB12 = 1

                    Else

                        MajoB12 = (prixuB2 * 8)


                        If MajoB12 < MajoB11 Then
                            MajoB12 = MajoB11
                            traitB12 = 1

                            Exit Function

                        Else


                        End If


                    End If


                End If


            Else
            End If

        End If


    End Function

    ''' <summary>
    ''' valbase = quantity × coefficient × price + surcharge. A non-zero honorarium below it becomes
    ''' the base instead: 2 × 1.5 × 20 + 5 = 65, so honorarium 50 gives 50, while 0 or 80 gives 65.
    ''' </summary>
    Public Function traitB13(ByRef coef13 As Object, ByRef prixuB2 As Double, ByRef qte13 As Object, ByRef honorB13 As Object, ByRef Majofin As Object, ByRef base13 As Object) As Short

        Dim valbase As Double


        valbase = (qte13 * coef13 * prixuB2) + Majofin


        If (honorB13 < valbase) And honorB13 <> 0 Then
            base13 = honorB13
            traitB13 = 1

        Else
            base13 = valbase
            traitB13 = 1


        End If

    End Function

    ''' <summary>
    ''' Looks up the tariff price for A and AM, adds the surcharge and takes the smaller of that sum
    ''' and the honorarium. Price 25 plus surcharge 5 gives 30, so honorarium 28 gives a base of 28.
    ''' </summary>
    Public Function traitB14(ByRef datebase14 As Object, ByRef speciaB14 As Object, ByRef conventB14 As Object, ByRef prestaB14 As Object, ByRef zontarifB14 As Object, ByRef prixuB14 As Double, ByRef honorB14 As Object, ByRef Majofin As Object, ByRef baseB14 As Object) As Short
        Dim resulB14 As Short
        Dim datebase2 As Date
        Dim speciab As Integer
        Dim conventab As Integer
        Dim zonetarifab As Integer
        Dim prestabas As String
        Dim prixuB2 As Single
        datebase2 = datebase14
        speciab = speciaB14
        conventab = conventB14
        zonetarifab = zontarifB14
        prestabas = prestaB14

        'appel du calcul de Tarif Majoration
        resulB14 = liretarifss(datebase2, speciab, conventab, zonetarifab, prestabas, prixuB2, 0, 0)
        If resulB14 < 0 Then
            traitB14 = resulB14
            Exit Function
        End If
        ' prixuB2 is a Single, so the sum is held at single precision.
        prixuB2 = prixuB2 + Majofin
        If prixuB2 < honorB14 Then
            baseB14 = prixuB2
        Else
            baseB14 = honorB14
        End If
        traitB14 = 1
    End Function

    ''' <summary>
    ''' For speciality 19 or 36 with code SPR, SC or TO, and for 18 with PRO, SCM or ORT, the date
    ''' of the last service becomes the reference date; other codes use the act date. Other
    ''' specialities leave datebase as it was. Returns 1.
    ''' </summary>
    Public Function traitB1bis(ByRef datacte As Object, ByRef datderpres As Object, ByRef datebase As Object, ByRef spezia As Object, ByRef Prestation As Object) As Object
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
        End Select
        traitB1bis = CShort(1)
    End Function

    Public Function traitB1(ByRef datacte As Object, ByRef datebase As Object) As Object
        'transfert de la date d'acte

        datebase = datacte


        traitB1 = CShort(1)


    End Function

    ''' <summary>
    ''' Converts its arguments to typed locals for liretarifss and writes the tariff price back into
    ''' prixuB2, which is the caller's unit price; the surcharges read here are discarded.
    ''' </summary>
    Public Function traitB2(ByVal datebase2 As Date, ByVal speciab2 As Integer, ByRef conventB2 As Integer, ByVal prestab2 As String, ByVal zontarifb2 As Integer, ByRef prixuB2 As Double) As Short
        Dim resulb2 As Integer
        Dim majodjf1 As Single
        Dim majonuit1 As Single

        Dim datebase As Date
        Dim speciaps As Integer
        Dim conventaps As Integer
        Dim zonetarifap As Integer
        Dim prestaps As String
        Dim prixprest As Single

        datebase = datebase2
        speciaps = speciab2
        conventaps = conventB2
        zonetarifap = zontarifb2
        prestaps = prestab2

        prixprest = prixuB2
        resulb2 = liretarifss(datebase, speciaps, conventaps, zonetarifap, prestaps, prixprest, majonuit1, majodjf1)
        prixuB2 = prixprest
        traitB2 = resulb2
    End Function

    ''' <summary>
    ''' Installations before the cut-off date in the code match APPAREILS by class alone: FTN
    ''' applies when fewer than 7 years have passed, FTR otherwise. Later ones match class and zone:
    ''' FTR applies when numexam exceeds seuil, FTN otherwise. The fee is held in a Short and stays
    ''' 0 when no row matches. The smaller of fee and honorarium is returned in baseB4.
    ''' </summary>
    Public Function traitB4(ByRef datinstalB4 As Object, ByRef clasaparB4 As Object, ByRef zonimplanB4 As Object, ByRef numexamB4 As Object, ByRef honorB4 As Object, ByRef baseB4 As Object) As Short


        Dim base4 As Short
        Dim resul4 As String

        If datinstalB4 < #8/1/1991# Then


            resul4 = (" select * from APPAREILS where classe = '" & Trim(Replace(CStr(clasaparB4), "'", "''")) & "'")
            snapsca = bdd.OpenRecordset(CStr(resul4), DAO.RecordsetTypeEnum.dbOpenSnapshot)


            If Not (snapsca.EOF And snapsca.BOF) Then
                snapsca.MoveFirst()

                ' DateDiff by year counts calendar-year boundaries crossed, not full years, so an
                ' installation in December counts as 1 year old in January.
                If DateDiff(DateInterval.Year, datinstalB4, Now) < 7 Then
                    base4 = snapsca.Fields("FTN").Value
                Else
                    base4 = snapsca.Fields("FTR").Value
                End If
            End If
        Else
            resul4 = (" select * from APPAREILS where classe = '" & Trim(Replace(CStr(clasaparB4), "'", "''")) & "'" & "AND zone = '" & Trim(Replace(CStr(zonimplanB4), "'", "''")) & "'")
            snapsca = bdd.OpenRecordset(CStr(resul4), DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (snapsca.EOF And snapsca.BOF) Then
                snapsca.MoveFirst()

                If numexamB4 > snapsca.Fields("seuil").Value Then
                    base4 = snapsca.Fields("FTR").Value
                Else
                    base4 = snapsca.Fields("FTN").Value

                End If
            End If
        End If

        snapsca.Close()
        snapsca = Nothing

        If base4 < honorB4 Then
            baseB4 = base4
        Else
            baseB4 = honorB4
        End If

        traitB4 = 1

    End Function

    ''' <summary>
    ''' Looks up the class first; above seuil exams take FTR from that row. Otherwise the row is
    ''' re-read by class and zone and FTN is taken. The Short fee stays 0 without a match and is
    ''' limited by the honorarium.
    ''' </summary>
    Public Function traitB5(ByRef datinstalB5 As Object, ByRef clasaparB5 As Object, ByRef zonimplanB5 As Object, ByRef numexamB5 As Object, ByRef honorB5 As Object, ByRef baseB5 As Object) As Short

        Dim base5 As Short
        Dim resul5 As String

        resul5 = (" select * from APPAREILS where classe = '" & Trim(Replace(CStr(clasaparB5), "'", "''")) & "'")
        snapirm = bdd.OpenRecordset(CStr(resul5), DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (snapirm.EOF And snapirm.BOF) Then
            snapirm.MoveFirst()

            If numexamB5 > snapirm.Fields("seuil").Value Then
                base5 = snapirm.Fields("FTR").Value
            Else
                resul5 = (" select * from APPAREILS where classe = '" & Trim(Replace(CStr(clasaparB5), "'", "''")) & "'" & "AND zone = '" & Trim(Replace(CStr(zonimplanB5), "'", "''")) & "'")
                snapirm.Close()
                snapirm = Nothing
                snapirm = bdd.OpenRecordset(CStr(resul5), DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If Not (snapirm.EOF And snapirm.BOF) Then
                    snapirm.MoveFirst()
                    base5 = snapirm.Fields("FTN").Value
                End If
            End If

        End If

        snapirm.Close()
        snapirm = Nothing

        If base5 < honorB5 Then
            baseB5 = base5
        Else
            baseB5 = honorB5
        End If

        traitB5 = 1

    End Function

    ''' <summary>
    ''' Codes V to SFI and unlisted codes get nature "F". Codes K to SF get "P" when the coefficient
    ''' is at least 15, so 14.5 gives "F" and 15 gives "P". Returns 1.
    ''' </summary>
    Public Function traitB6(ByRef speciaB6 As Object, ByRef prestaB6 As Object, ByRef coef6 As Object, ByRef prestacompl6 As Object, ByRef natmajB6 As Object) As Short
        'contrôle du type de prestation

        Select Case prestaB6
            Case "V", "VS", "VNP", "C", "CS", "CNP", "A", "AM", "SFI"
                natmajB6 = "F"
            Case "K", "KA", "KC", "KE", "Z", "ZN", "D", "DC", "SC", "SCM", "SF"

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
    ''' Sets nature "F" and returns 1 for complement N or F; other complement codes leave the nature
    ''' unchanged and return the default 0.
    ''' </summary>
    Public Function traitB6bis(ByRef prestaB6b As Object, ByRef prestacompl6b As Object, ByRef natmajB6bis As Object) As Short
        If prestacompl6b = "N" Or prestacompl6b = "F" Then
            natmajB6bis = "F"
            traitB6bis = 1
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Returns 10 percent of coefficient × unit price; coefficient 20 and price 10 give 20 × 10 ×
    ''' 10 / 100 = 20. Always returns 1.
    ''' </summary>
    Public Function traitB7(ByRef coef7 As Object, ByRef prixuB2 As Object, ByRef majob7 As Object) As Short
        'calcul de la majoration

        majob7 = (((coef7 * 10) * prixuB2) / 100)

        '**************************************

        traitB7 = 1

    End Function

    ''' <summary>
    ''' Keeps only the Majornuit surcharge from liretarifss. majonuit1 starts from the incoming
    ''' majob8 and is written back, and a failed lookup sets it to 0.
    ''' </summary>
    Public Function traitB8(ByRef datebase8 As Object, ByRef speciaB8 As Object, ByRef conventB8 As Object, ByRef prestaB8 As Object, ByRef zontarifB8 As Object, ByRef majob8 As Object) As Short
        Dim resulB8 As Short
        Dim datebase2 As Date
        Dim speciab As Integer
        Dim conventab As Integer
        Dim zonetarifab As Integer
        Dim prestabas As String
        Dim prixuB2, majonuit1 As Single
        datebase2 = datebase8
        speciab = speciaB8
        conventab = conventB8
        zonetarifab = zontarifB8
        prestabas = prestaB8

        'appel du calcul de Tarif Majoration
        prixuB2 = 0
        majonuit1 = majob8
        resulB8 = liretarifss(datebase2, speciab, conventab, zonetarifab, prestabas, prixuB2, 0, majonuit1)
        majob8 = majonuit1
        traitB8 = resulB8
    End Function

    ''' <summary>
    ''' For nature "F" the result is majob8. For "P" it is majob8 when that is at least majob7;
    ''' otherwise majob7 limited to 15 × price, and the limited value is not compared with majob8
    ''' again. With price 10, majob7 20 and majob8 5, the result is 20, under the limit 150.
    ''' </summary>
    Public Function traitB9(ByRef prixuB2 As Object, ByRef natmajB6 As Object, ByRef majob7 As Object, ByRef majob8 As Object, ByRef MajoB9 As Object) As Short

        If natmajB6 = "F" Then

            MajoB9 = majob8

            traitB9 = 1


        Else
            If natmajB6 = "P" Then


                If (majob7 <= majob8) Then
                    MajoB9 = majob8

                    traitB9 = 1

                    Exit Function
                Else
                    If (majob7 < (prixuB2 * 15)) Then
                        MajoB9 = majob7

                        traitB9 = 1


                    Else
                        MajoB9 = (prixuB2 * 15)


                        traitB9 = 1

                        Exit Function

                    End If


                End If


            Else
            End If
        End If
    End Function

End Module
