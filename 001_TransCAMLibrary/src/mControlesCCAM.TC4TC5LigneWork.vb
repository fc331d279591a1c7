' Each function here works the same way through the FISISV_SRT routines and the shared gsvmotcle
' object: it opens an input zone, appends typed groups of fields, runs a named step (a rule or a
' data lookup), then reads the result structures back into gsvmotcle with FISISV_RecupStruct.
' TC4TC5_LigneWork sends per-line CCAM data, applies "C-exofacture" and writes the returned rate
' and justification code back into facfse.wprestCCAM. RC1 and RC2 look up an act code at a
' reference date. gsvmotcle is used both to build and to decode groups, so the calls must stay in
' this order.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module mControlesCCAM

    ''' <summary>
    ''' Returns False as soon as one per-line group is refused or the rule returns nonzero. Returns
    ''' True when no line was sent, or after the results have been read back.
    ''' </summary>
    Public Function TC4TC5_LigneWork(ByRef ligneWork As Integer, ByRef d As Date, ByRef topexofacture As String, ByRef codeconvention As String) As Boolean
        Dim k, I As Integer
        Dim Buffer As New VB6.FixedLengthString(10000)
        Dim nbLigneAffich As Integer
        Dim nbLigneAnnexe As Integer
        Dim ligneAnnexeSuivante As Integer
        Dim zapsv As String

        Dim erreurpsv As Integer

        Dim SSVrang As Short

        erreurpsv = FISISV_SRT_CommencerZoneEntree()
        SSVrang = -1
        zapsv = ""
        TrapSSVError(erreurpsv, SSVrang, zapsv)

        'Initialisation du groupeSV 3400
        gsvmotcle.SupprimerChamps()
        ' Group 3400 carries the convention code and the executor's caisse without leading zeros,
        ' so 5 becomes "5".
        gsvmotcle.TypeDeGroupe = 3400
        gsvmotcle.AjouterChamp(codeconvention)
        gsvmotcle.AjouterChamp(VB6.Format(vbcartecps.CaisseExecutant, "##0"))

        erreurpsv = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

        SSVrang = -1
        zapsv = ""
        TrapSSVError(erreurpsv, SSVrang, zapsv)

        nbLigneAffich = 0
        nbLigneAnnexe = 0
        ligneAnnexeSuivante = 0
        I = 0

        ' The condition tests benec and situec, not values taken from line k.
        For k = 1 To wmaxLignCCAM

            If benec > 0 And situec > 0 Then
                ' Counts the lines sent; this count later decides how many result structures are
                ' read back.
                nbLigneAffich += 1
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3450
                ' The four-digit line number, such as "0007" for k = 7, heads every group so the
                ' returned 3431 groups can be matched to wprestCCAM(k).
                gsvmotcle.AjouterChamp(VB6.Format(k, "0000"))
                ' The date is followed by four literal zeros, giving twelve characters.
                gsvmotcle.AjouterChamp(VB6.Format(d, "yyyymmdd0000"))
                gsvmotcle.AjouterChamp(facfse.wprestCCAM(k).wacteCCAM)

                erreurpsv = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                SSVrang = -1
                zapsv = ""
                If TrapSSVError(erreurpsv, SSVrang, zapsv) <> 0 Then Return False

                I += 1
                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3421
                gsvmotcle.AjouterChamp(VB6.Format(k, "0000"))
                ' Amounts are sent in hundredths with no decimals, so 23.5 becomes "2350".
                gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(k).wbaseremb * 100, "######0"))
                gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(k).wbaserembhorsforfait * 100, "######0"))
                gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(k).wbaserembthAMO * 100, "######0"))

                erreurpsv = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                SSVrang = -1
                zapsv = ""
                If TrapSSVError(erreurpsv, SSVrang, zapsv) <> 0 Then Return False

                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3431
                gsvmotcle.AjouterChamp(VB6.Format(k, "0000"))

                ' For regime code 10 the rate goes through enlevetauxCRPCEN before sending, and
                ' ajoutetauxCRPCEN reverses it on read-back.
                If Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 10 Then
                    gsvmotcle.AjouterChamp(VB6.Format(enlevetauxCRPCEN(facfse.wprestCCAM(k).wtauxremb, Trim(facfse.wprestCCAM(k).wregroupementCCAM)), "##0"))
                Else
                    gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(k).wtauxremb, "##0"))
                End If

                ' The justification code is sent as one digit.
                gsvmotcle.AjouterChamp(VB6.Format(facfse.wprestCCAM(k).wcodjustifccam, "0"))

                erreurpsv = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                SSVrang = -1
                zapsv = ""
                If TrapSSVError(erreurpsv, SSVrang, zapsv) <> 0 Then Return False


                gsvmotcle.SupprimerChamps()
                gsvmotcle.TypeDeGroupe = 3441
                gsvmotcle.AjouterChamp(VB6.Format(k, "0000"))
                Dim top_exofac As String = accesbd32.videsichrz(topexofacture)
                ' A blank exoneration flag is sent as "N".
                If Trim(top_exofac) = "" Then
                    gsvmotcle.AjouterChamp("N")
                Else
                    gsvmotcle.AjouterChamp(Trim(accesbd32.videsichrz(topexofacture)))
                End If


                erreurpsv = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
                SSVrang = -1
                zapsv = ""
                If TrapSSVError(erreurpsv, SSVrang, zapsv) <> 0 Then Return False

            End If

        Next k

        If nbLigneAffich > 0 Then

            ' The rule runs only when at least one line was sent.
            zapsv = "C-exofacture"

            erreurpsv = FISISV_SRT_AppliquerRegle(zapsv)

            SSVrang = 0
            zapsv = ""
            TrapSSVError(erreurpsv, SSVrang, zapsv)
            If erreurpsv = 0 Then
                ' nbLigneAnnexe and ligneAnnexeSuivante stay zero, so nbLigneAffich + 1 structures
                ' are read. With 3 lines sent, indices 0 to 3 are read.
                For k = 1 To nbLigneAffich + nbLigneAnnexe + ligneAnnexeSuivante + 1

                    erreurpsv = FISISV_RecupStruct(k - 1, Buffer.Value, 10000)

                    gsvmotcle.Buffer = Buffer.Value


                    Select Case gsvmotcle.TypeDeGroupe
                        Case 3431
                            ' Field 0 is the line number, field 1 the rate and field 2 the
                            ' justification code, in the order they were sent. Lines with
                            ' wdonneeforcee(0) set keep their own values.
                            If Not facfse.wprestCCAM(CInt(Val(gsvmotcle(0)))).wdonneeforcee(0) Then
                                facfse.wprestCCAM(CInt(Val(gsvmotcle(0)))).wcodjustifccam = gsvmotcle(2)
                                facfse.wprestCCAM(CInt(Val(gsvmotcle(0)))).wtauxremb = CShort(gsvmotcle(1))
                                If Val(VITALE.assure.Fields(VITALE_CODE_REGIME)) = 10 Then
                                    facfse.wprestCCAM(CInt(Val(gsvmotcle(0)))).wtauxremb = ajoutetauxCRPCEN(facfse.wprestCCAM(CInt(Val(gsvmotcle(0)))).wtauxremb, Trim(facfse.wprestCCAM(CInt(Val(gsvmotcle(0)))).wregroupementCCAM))
                                End If
                            End If

                        ' Groups 3461 and 3531, and any other type, are read but change nothing.
                        Case 3461

                            Select Case gsvmotcle(0)
                                Case "1", "2", "3", "4"
                            End Select

                        Case 3531

                        Case Else

                    End Select
                Next k
                TC4TC5_LigneWork = True
            Else
                TC4TC5_LigneWork = False
            End If

        Else
            ' With no line sent, the rule is skipped and the result is True.
            TC4TC5_LigneWork = True
        End If

    End Function
    ''' <summary>
    ''' Sends act code CodeActe as group 3100 and consults "CCAM-2" at DateReference (yyyymmdd).
    ''' Each returned structure is read as code and label pairs. On the first code equal to
    ''' codeactivite, the label goes to libelle and the result is True. The result is False when
    ''' nothing matches. It is True with libelle untouched when the consultation reports an error.
    ''' </summary>
    Public Function RC1(ByRef DateReference As Object, ByRef CodeActe As String, ByRef codeactivite As Object, ByRef libelle As Object) As Boolean
        Dim I As Integer
        Dim Buffer As New VB6.FixedLengthString(1000)
        Dim resultatSSV As Integer
        Dim ligneSSV As Integer
        Dim zapsv As String
        Dim erreurpsv As Integer
        Dim SSVrang As Short
        resultatSSV = FISISV_SRT_CommencerZoneEntree()

        erreurpsv = resultatSSV
        SSVrang = -1
        zapsv = ""
        TrapSSVError(erreurpsv, SSVrang, zapsv)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3100

        gsvmotcle.AjouterChamp(CodeActe)

        resultatSSV = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

        erreurpsv = resultatSSV
        SSVrang = -1
        zapsv = ""
        TrapSSVError(erreurpsv, SSVrang, zapsv)

        zapsv = "CCAM-2"

        resultatSSV = FISISV_SRT_ConsulterDonnee(zapsv, VB6.Format(DateReference, "yyyymmdd"))

        erreurpsv = resultatSSV
        SSVrang = 0
        zapsv = ""
        If TrapSSVError(erreurpsv, SSVrang, zapsv) = 0 Then

            ligneSSV = 0
            Do
                ' Fills the buffer with 1000 null characters before each read.
                Buffer.Value = New String(Nothing, 1000)

                resultatSSV = FISISV_RecupStruct(ligneSSV, Buffer.Value, 1000)

                ' A positive result means a structure was read. The loop ends at the first result
                ' that is not positive.
                If resultatSSV > 0 Then
                    ligneSSV = ligneSSV + 1
                    gsvmotcle.Buffer = Buffer.Value

                    ' For example, with fields "A","x","B","y" and codeactivite "B", a match
                    ' occurs at I = 2 and libelle becomes "y".
                    For I = 0 To gsvmotcle.NombreDeChamps - 1 Step 2
                        If codeactivite = gsvmotcle(I) Then
                            libelle = gsvmotcle(I + 1)
                            Return True
                        End If
                    Next I
                End If
            Loop While resultatSSV > 0

            Return False

        Else
            Return True
        End If
    End Function

    ' nouvel algorithme 'algo2'
    Public Function RC2(ByRef DateReference As Object, ByRef CodeActe As String, ByRef codeactivite As String) As Short

        ' Sends the act code and activity code as group 3101, consults "CCAM-4a" at DateReference
        ' and returns a number taken from the first returned structure.
        Dim Buffer As New VB6.FixedLengthString(10000)
        Dim resultatSSV As Integer
        Dim ligneSSV As Integer
        Dim zapsv As String
        Dim erreurpsv As Integer
        Dim SSVrang As Short

        erreurpsv = FISISV_SRT_CommencerZoneEntree()
        SSVrang = -1
        zapsv = ""
        TrapSSVError(erreurpsv, SSVrang, zapsv)

        gsvmotcle.SupprimerChamps()
        gsvmotcle.TypeDeGroupe = 3101
        gsvmotcle.AjouterChamp(CodeActe)
        gsvmotcle.AjouterChamp(codeactivite)
        resultatSSV = FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)

        erreurpsv = resultatSSV
        SSVrang = -1
        zapsv = ""
        TrapSSVError(erreurpsv, SSVrang, zapsv)

        zapsv = "CCAM-4a"
        resultatSSV = FISISV_SRT_ConsulterDonnee(zapsv, VB6.Format(DateReference, "yyyymmdd"))

        erreurpsv = resultatSSV
        SSVrang = 0
        zapsv = ""
        ' When the consultation fails, the result is 0.
        If TrapSSVError(erreurpsv, SSVrang, zapsv) <> 0 Then
            ' pas de répertoire
            RC2 = 0
        Else
            ligneSSV = 0

            ' Only the first structure is read.
            resultatSSV = FISISV_RecupStruct(ligneSSV, Buffer.Value, 10000)

            gsvmotcle.Buffer = Buffer.Value
            If gsvmotcle.TypeDeGroupe = 3111 Then
                ' For a 3111 group the result is field 0 minus one, so "3" gives 2. Otherwise the
                ' FISISV_RecupStruct return value itself is returned.
                RC2 = Val(CStr(CShort(gsvmotcle(0)))) - 1
            Else
                RC2 = resultatSSV
            End If
        End If

    End Function
End Module
