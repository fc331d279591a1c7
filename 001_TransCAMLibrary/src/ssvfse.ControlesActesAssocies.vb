' Prepares and checks the care sheet held in the shared facfse and saisiefse state before it is
' formatted. meffsee recomputes reimbursement rates and totals, and asks the user to confirm the
' paid amount according to INI options. It aborts when the recomputation changed the amount due,
' and only then calls mise_en_forme_fse. The two determineindicateur functions turn the forcing
' codes collected on the sheet into single-character indicators. The control functions scan the
' act slots of one entry line, stopping at the first zero slot or after slot 201, and return -1
' when a required companion act is missing or two acts cannot be billed together, otherwise 0.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports stockage_fichiers_ini = TransCAM_Library.structures_publiques_librairie
Imports VITALE = structures_publiques_cartevitale
Imports TransCAM_Library.interface_entree_generale_librairie
Imports Declarations = TransCAM_Library.Declarat
Imports TransCAM_Library.majcsv
Imports TransCAM_Library.vbcartevitale
Imports TransCAM_Library.declare32

Partial Public Module ssvfse

    ''' <summary>
    ''' Returns -1 when the user cancels or when the recomputed amount due differs; otherwise it
    ''' returns the result of mise_en_forme_fse. A cancel, an abort and a negative formatting result
    ''' all reset oldnum to 99999999 and oldnompre to an empty string.
    ''' </summary>
    Function meffsee() As Short


        Dim ind As Short

        Dim motif As String
        Dim montotalaafficher As String
        Dim montotal As Double
        Dim mtdu As Double

        ' Totals are captured before the recomputation below, so the second confirmation can tell
        ' whether calculbasetauxremb or calcultotfds changed them.
        montotal = facfse.ident.mttotal
        mtdu = facfse.ident.mtdu

        ' Set for the duration of the processing; it is reset to False after mise_en_forme_fse
        ' returns.
        forcagelecture = True

        'met à jour les taux de remboursement dans la norme numérique
        calculbasetauxremb()

        ' The third argument is True only when regime_accident_de_travail equals "08".
        calcultotfds(facfse.ident.tpAmo_b, facfse.ident.tpAmc_b, facfse.ident.regime_accident_de_travail = "08")

        Cursor.Current = System.Windows.Forms.Cursors.[Default]


        Dim libellecartedemo As String
        libellecartedemo = ""

        ' Both tests compare assured-person fields read from the Vitale card; when both match, the
        ' second assignment wins, so the test label replaces the demonstration label.
        If VITALE.assure.Fields(VITALE_CODE_REGIME) = "01" And VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "999" And VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "9999" Then
            libellecartedemo = "CARTE DE DEMONSTRATION" & vbCrLf & vbCrLf
        End If

        If VITALE.assure.Fields(VITALE_CAISSE_GESTIONNAIRE) = "349" Or VITALE.assure.Fields(VITALE_CENTRE_GESTIONNAIRE) = "0349" Then
            libellecartedemo = "CARTE DE TEST" & vbCrLf & vbCrLf
        End If

        motif = ""
        ' motif collects optional warnings that are appended to the end of the confirmation text.
        If forcagemontantaindiquer Then
            motif = vbCrLf & vbCrLf & "FORCAGE BASE DE REMBOURSEMENT ASSURANCE MALADIE OBLIGATOIRE" & vbCrLf
        End If

        ' The complementary-part warning is added only when the practitioner does not use STS,
        ' tpAmc_b is set and topcmu is not.
        If Not vbcartecps.PSutilisationSTS Then
            If facfse.ident.tpAmc_b Then
                If Not facfse.ident.topcmu Then
                    motif = motif + vbCrLf + "Attention, les montants de la part complémentaire proposés ne sont pas issus des moteurs de tarification SESAM-Vitale"
                End If
            End If
        End If


        Dim consignetraceplus As Boolean
        consignetraceplus = False

        Dim section As String
        Dim clef As String


        section = "general"
        clef = "logSauvegardeFSE"

        ' Extra tracing before and after the dialog is turned on only when key logSauvegardeFSE in
        ' section general is exactly 1; the default 0 leaves it off.
        If GetPrivateProfileint(section, clef, 0, stockage_fichiers_ini.tcecini) = 1 Then consignetraceplus = True


        Dim texte As String

        If consignetraceplus Then
            texte = "Avant message affiché : Feuille de soins pour le patient XXXX ..."
            Log(texte)
        End If

        clef = "opctou"
        section = "options"

        ' The first confirmation dialog appears only when options/opctou is nonzero; when it is 0,
        ' processing goes straight to the changed-amount check.
        If GetPrivateProfileint(section, clef, 0, stockage_fichiers_ini.tcecini) <> 0 Then

            Cursor.Current = System.Windows.Forms.Cursors.[Default]

            montotalaafficher = ""

            ' There are four message variants: tpAmo_b adds the third-party wording, and
            ' devisetarif selects the currency. With devisetarif 0 the amount is treated as francs
            ' and its euro value is shown; otherwise it is treated as euros, with an optional
            ' franc value.
            If facfse.ident.tpAmo_b Then

                If devisetarif = 0 Then

                    ' Amounts use the format #######0.00, so 12.5 shows as 12.50 and 0 as 0.00.
                    rep = MsgBox(libellecartedemo & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " FRF " & "(soit " & VB6.Format(franceuro(facfse.ident.mtdu), "#######0.00") & " Euros)" & vbLf & vbCr & "et tiers payant" & motif, MsgBoxStyle.OkCancel)
                Else
                    ' Under Option Strict Off the integer read here is used as a Boolean, so any
                    ' nonzero montantenfranc value adds the franc equivalent.
                    If GetPrivateProfileint("options", "montantenfranc", 0, stockage_fichiers_ini.tcecini) Then
                        montotalaafficher = "(soit " & VB6.Format(eurofranc(facfse.ident.mtdu), "#######0.00") & " FRF)"
                    Else
                        montotalaafficher = ""
                    End If
                    rep = MsgBox(libellecartedemo & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " Euro " & montotalaafficher & vbCrLf & "et tiers payant" & motif, MsgBoxStyle.OkCancel)
                End If

            Else

                If devisetarif = 0 Then
                    ' Unlike the third-party variants, these two dialogs carry a title.
                    rep = MsgBox(libellecartedemo & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " FRF " & "(soit " & VB6.Format(franceuro(facfse.ident.mtdu), "#######0.00") & " Euros)" & motif, MsgBoxStyle.OkCancel, "Confirmation de l'enregistrement")
                Else
                    If GetPrivateProfileint("options", "montantenfranc", 0, stockage_fichiers_ini.tcecini) Then
                        montotalaafficher = "(soit " & VB6.Format(eurofranc(facfse.ident.mtdu), "#######0.00") & " FRF)"
                    Else
                        montotalaafficher = ""
                    End If
                    rep = MsgBox(libellecartedemo & "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " Euro " & montotalaafficher & vbCrLf & motif, MsgBoxStyle.OkCancel, "Confirmation de l'enregistrement")
                End If

            End If

            ' Cancelling stops before formatting and clears oldnum and oldnompre the same way a
            ' failed formatting does.
            If rep = vbCancel Then
                meffsee = -1
                oldnum = 99999999
                oldnompre = ""
                Exit Function
            End If

        End If

        If consignetraceplus Then
            texte = "Après message affiché : Feuille de soins pour le patient XXXX ..."
            Log(texte)
        End If


        '**** confirmation du montant quand dernières infos avec modification du montant total
        If (GetPrivateProfileint("options", "opcmd", 0, stockage_fichiers_ini.tcecini) <> 0 Or GetPrivateProfileint("options", "opctou", 0, stockage_fichiers_ini.tcecini) <> 0) And _
       (montotal <> facfse.ident.mttotal Or mtdu <> facfse.ident.mtdu) Then

            ' Reached when opcmd or opctou is nonzero and the total or the amount due moved during
            ' recomputation. For example, mtdu 25.00 before and 20.00 after shows this warning
            ' with 20.00.
            Cursor.Current = System.Windows.Forms.Cursors.[Default]


            If facfse.ident.tpAmo_b Then

                rep = MsgBox("ATTENTION MONTANT SOLDE A PAYER MODIFIE !" & vbCrLf & _
                 "(Les droits du patient ont été réexaminés en fonction des données de la FSE)" & vbCrLf & _
                 "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & _
                 "Pour un montant réglé  de " & VB6.Format(facfse.ident.mtdu, "#######0.00") & " et tiers payant", MsgBoxStyle.OkCancel)

            Else

                rep = MsgBox("ATTENTION MONTANT SOLDE A PAYER MODIFIE !" & vbCrLf & _
                "(Les droits du patient ont été réexaminés en fonction des données de la FSE)" & vbCrLf & _
                "Feuille de soins pour le Patient " & VITALE.benef(benec).Fields(VITALE_NOM_PATRO) & " " & VITALE.benef(benec).Fields(VITALE_PRENOM) & vbLf & vbCr & _
                "Pour un montant réglé de " & VB6.Format(facfse.ident.mtdu, "#######0.00"), MsgBoxStyle.OkCancel)

            End If

            ' A changed amount due aborts even when the user presses OK, after chdonfds is called.
            ' When only the total changed, OK continues to formatting and Cancel aborts.
            If mtdu <> facfse.ident.mtdu Or rep = vbCancel Then

                stockage_fichiers_ini.interface_librairie.chdonfds()
                meffsee = -1
                oldnum = 99999999
                oldnompre = ""
                Exit Function
            End If


        End If

        ' The wait cursor is shown during formatting; ind keeps the return value of
        ' mise_en_forme_fse as the function's result.
        Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

        ind = mise_en_forme_fse()

        If ind < 0 Then
            oldnum = 99999999
            oldnompre = ""
        End If
        forcagelecture = False

        meffsee = ind
    End Function

    ''' <summary>
    ''' Grows fsessv to upper bound indice + 1 while keeping the existing entries, and returns that
    ''' new bound. For indice 3 the array becomes 0 to 4 and 4 is returned; indice itself is not
    ''' changed.
    ''' </summary>
    Function ajouteindfsessv(ByRef indice As Object) As Short

        ajouteindfsessv = indice + 1

        ReDim Preserve fsessv(indice + 1)

    End Function

    ''' <summary>
    ''' Combines the AMO forcing codes of the sheet into one indicator. No code gives a single
    ''' space, and one code is returned as it is, without mapping. Several codes are merged by
    ''' priority: Y or Z wins, then M, then S, then A, each refined by D or N (M also by S), then N,
    ''' then D, then T together with W; anything else gives N.
    ''' </summary>
    Function determineindicateur14401() As String


        Dim FLAG_MONTANT_TOTAL_HOSPITALISATION As Boolean
        Dim FLAG_MONTANT_HONORAIRE As Boolean
        Dim FLAG_MONTANT_FRAIS_ANNEXE As Boolean
        Dim FLAG_MONTANT_RESTANT_DU_PATIENT As Boolean
        Dim FLAG_HOSPITALISATION As Boolean
        Dim FLAG_MONTANT_A_DEDUIRE_ACOMPTE As Boolean

        Dim FLAG_MONTANT_A_DANS_LE_DOSSIER As Boolean
        Dim FLAG_OPTAM_OU_OPTAM_AMC As Boolean

        If facfse.ident.nbforcageFACAMO = 0 Then
            determineindicateur14401 = " "
            Exit Function
        End If

        If facfse.ident.nbforcageFACAMO = 1 Then
            determineindicateur14401 = facfse.ident.forcageFACAMO(1)
            Exit Function
        End If

        ' forcageFACAMO is read from index 1, so entry 0 is never used. "W" is the OPTAM flag.
        For i As Short = 1 To facfse.ident.nbforcageFACAMO

            ' Codes not listed here are ignored, so a list made only of unlisted codes ends in N.
            Select Case facfse.ident.forcageFACAMO(i)

                Case "M"
                    FLAG_MONTANT_TOTAL_HOSPITALISATION = True
                Case "A"
                    FLAG_MONTANT_HONORAIRE = True
                Case "N"
                    FLAG_MONTANT_FRAIS_ANNEXE = True
                Case "S"
                    FLAG_MONTANT_RESTANT_DU_PATIENT = True
                Case "D"
                    FLAG_HOSPITALISATION = True
                Case "T"
                    FLAG_MONTANT_A_DEDUIRE_ACOMPTE = True
                Case "W"
                    FLAG_OPTAM_OU_OPTAM_AMC = True

                Case "Y"
                    FLAG_MONTANT_A_DANS_LE_DOSSIER = True
                Case "Z"
                    FLAG_MONTANT_A_DANS_LE_DOSSIER = True


            End Select
        Next i

        If FLAG_MONTANT_A_DANS_LE_DOSSIER Then
            determineindicateur14401 = "Y"
            Return determineindicateur14401
        End If

        ' With M present, D gives O, else N gives P, else S gives R, else M. Example: codes S and
        ' M give R, because the M branch is tested before the S branch.
        If FLAG_MONTANT_TOTAL_HOSPITALISATION Then
            If FLAG_HOSPITALISATION Then
                determineindicateur14401 = "O"
            ElseIf FLAG_MONTANT_FRAIS_ANNEXE Then
                determineindicateur14401 = "P"
            ElseIf FLAG_MONTANT_RESTANT_DU_PATIENT Then
                determineindicateur14401 = "R"
            Else
                determineindicateur14401 = "M"
            End If

            Exit Function
        End If


        ' Example: codes S and N give H; codes S and D give G, because D is tested first.
        If FLAG_MONTANT_RESTANT_DU_PATIENT Then

            If FLAG_HOSPITALISATION Then
                determineindicateur14401 = "G"
            ElseIf FLAG_MONTANT_FRAIS_ANNEXE Then
                determineindicateur14401 = "H"
            Else
                determineindicateur14401 = "S"
            End If
            Exit Function
        End If



        ' Example: codes A and N give J, and codes A and D give I.
        If FLAG_MONTANT_HONORAIRE Then

            If FLAG_HOSPITALISATION Then
                determineindicateur14401 = "I"
            ElseIf FLAG_MONTANT_FRAIS_ANNEXE Then
                determineindicateur14401 = "J"
            Else
                determineindicateur14401 = "A"
            End If
            Exit Function
        End If


        If FLAG_MONTANT_FRAIS_ANNEXE Then
            determineindicateur14401 = "N"
            Exit Function
        End If

        If FLAG_HOSPITALISATION Then
            determineindicateur14401 = "D"
            Exit Function
        End If

        ' T is returned only when W is also present; T without W falls through to N.
        If FLAG_MONTANT_A_DEDUIRE_ACOMPTE And FLAG_OPTAM_OU_OPTAM_AMC Then
            determineindicateur14401 = "T"
            Exit Function
        Else
            determineindicateur14401 = "N"
        End If

    End Function

    ''' <summary>
    ''' Returns an empty string when the sheet has no AMC forcing code, otherwise the first code.
    ''' With more than one code, the user is warned first and the remaining codes are ignored.
    ''' </summary>
    Function determineindicateur14402() As String

        determineindicateur14402 = ""


        If facfse.ident.nbforcageFACAMC > 0 Then
            If facfse.ident.nbforcageFACAMC > 1 Then
                MsgBox("Plusieurs forcages 1440 zone 2 ... non prévus")
                determineindicateur14402 = facfse.ident.forcageFACAMC(1)
                Exit Function

            Else
                determineindicateur14402 = facfse.ident.forcageFACAMC(1)
                Exit Function

            End If
        End If

    End Function


    ''' <summary>
    ''' Checks that act nom_acte in entry line ligne has a required companion act among the line's
    ''' other slots, using the prestaass rows for the act with the given specialty or specialty 0.
    ''' Returns 0 for HCS, when no rule row exists, or when any rule row finds a companion. Returns
    ''' -1 otherwise, including when every rule row has an empty associe value.
    ''' </summary>
    Function controle_actes_obligatoirement_associes_acte(ByVal nom_acte As String, ByVal ligne As String, ByVal indice As String, ByVal specialite As String) As Integer


        Dim nombre_associes As Integer

        Dim associe_trouve As Boolean

        controle_actes_obligatoirement_associes_acte = 0

        If nom_acte = "HCS" Then Return 0

        Dim rst As DAO.Recordset
        Dim requete As DAO.QueryDef
        Dim lesource As String
        ' The parameterized query keeps the act code and specialty out of the SQL text; rows with
        ' specia 0 apply to every specialty.
        lesource = "PARAMETERS pPresta Text ( 255 ), pSpecia Long; select * from prestaass where presta=[pPresta] AND (specia=0 or specia=[pSpecia])"

        ' An empty name creates a temporary QueryDef that is not saved in the database.
        requete = bdd.CreateQueryDef("", lesource)
        requete.Parameters("pPresta").Value = nom_acte
        requete.Parameters("pSpecia").Value = specialite
        rst = requete.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)

        associe_trouve = False
        ' EOF and BOF both True means an empty snapshot, so the act has no companion rule and
        ' passes.
        If rst.EOF And rst.BOF Then
            rst.Close()
            rst = Nothing
            Return 0
        End If

        ' Each rule row names one acceptable companion, so one match anywhere satisfies the act.
        While (Not rst.EOF And Not associe_trouve)
            'possede t il des associes????

            If videsinull(rst("associe")) <> "" Then

                nombre_associes = 0

                ' Slot values are indices into facfse.prest. A zero slot ends the line, and at
                ' most slots 0 to 201 are examined.
                While saisiefse(ligne).prestfac(nombre_associes) <> 0

                    'Test que la ligne n'est pas l'acte en cours

                    If nombre_associes <> indice Then

                        ' A CCAM slot qualifies in any of these cases: its regrouping code
                        ' matches, compinterro accepts it, its act code matches, or the rule value
                        ' is TOUTCCAM. It also qualifies when indicateurdeparcours is true for
                        ' nom_acte itself, in which case any other CCAM act of the line is
                        ' accepted.
                        If facfse.prest(saisiefse(ligne).prestfac(nombre_associes)).prestaCCAM Then

                            If (Trim(facfse.prest(saisiefse(ligne).prestfac(nombre_associes)).regroupementCCAM) = Trim(rst("associe").Value) _
                             Or compinterro(Trim(facfse.prest(saisiefse(ligne).prestfac(nombre_associes)).regroupementCCAM), Trim(rst("associe").Value))) Then

                                associe_trouve = True
                                ' Exit While leaves only the slot loop; the outer loop then stops
                                ' because associe_trouve is True.
                                Exit While

                            ElseIf (Trim(facfse.prest(saisiefse(ligne).prestfac(nombre_associes)).presta_Renamed) = Trim(rst("associe").Value)) Then
                                associe_trouve = True
                                Exit While

                            ElseIf (Trim(rst("associe").Value) = "TOUTCCAM") Then
                                associe_trouve = True
                                Exit While


                            ElseIf indicateurdeparcours(nom_acte) Then
                                associe_trouve = True
                                Exit While
                            End If

                        Else

                            'CDT n'a pas de regroupement CCAM
                            If facfse.prest(saisiefse(ligne).prestfac(nombre_associes)).presta_Renamed = rst("associe").Value _
                           Or compinterroacte(facfse.prest(saisiefse(ligne).prestfac(nombre_associes)).presta_Renamed, videsinull(rst("associe"))) Then


                                ' A non-CCAM slot qualifies when its code equals the rule value or
                                ' compinterroacte accepts it.
                                associe_trouve = True
                                Exit While
                            End If

                        End If
                    End If

                    ' Slots are tested in order, and the act's own slot (indice) is skipped after
                    ' conversion from String. When -1 is passed for an automatic act, no slot is
                    ' skipped.
                    nombre_associes = nombre_associes + 1

                    If nombre_associes > 201 Then
                        Exit While
                    End If
                End While
            End If

            rst.MoveNext()
        End While

        ' associe_trouve stays False when rows exist but none of them matched, which yields -1.
        If Not associe_trouve Then

            controle_actes_obligatoirement_associes_acte = -1

        End If

        rst.Close()
        rst = Nothing

    End Function

    ''' <summary>
    ''' Runs the companion checks for every act slot of line ind with specialty spec. Returns -1 at
    ''' the first failure; otherwise it returns the value of the last check made, which is 0 when
    ''' the line has no acts.
    ''' </summary>
    Function controle_actes_obligatoirement_associes(ByRef ind As Short, ByRef spec As Object) As Integer


        controle_actes_obligatoirement_associes = 0

        Dim nombre_acte, nombre_autres_actes As Integer

        nombre_acte = 0


        While saisiefse(ind).prestfac(nombre_acte) <> 0

            ' For an act where indicateurdeparcours is true, other than HCS, any other non-CCAM
            ' act of the line whose code starts with L fails the whole line at once.
            If (indicateurdeparcours(facfse.prest(saisiefse(ind).prestfac(nombre_acte)).presta_Renamed)) _
            And facfse.prest(saisiefse(ind).prestfac(nombre_acte)).presta_Renamed <> "HCS" Then

                nombre_autres_actes = 0

                While saisiefse(ind).prestfac(nombre_autres_actes) <> 0

                    If nombre_autres_actes <> nombre_acte And Not facfse.prest(saisiefse(ind).prestfac(nombre_autres_actes)).prestaCCAM Then
                        If Left$(facfse.prest(saisiefse(ind).prestfac(nombre_autres_actes)).presta_Renamed, 1) = "L" Then
                            controle_actes_obligatoirement_associes = -1
                            Exit Function
                        End If
                    End If

                    nombre_autres_actes = nombre_autres_actes + 1

                    If nombre_autres_actes > 201 Then
                        Exit While
                    End If

                End While
            End If

            ' The act's slot number is passed as indice so the act is not counted as its own
            ' companion.
            controle_actes_obligatoirement_associes = controle_actes_obligatoirement_associes_acte(CStr(facfse.prest(saisiefse(ind).prestfac(nombre_acte)).presta_Renamed), CStr(ind), CStr(nombre_acte), CStr(spec))

            If controle_actes_obligatoirement_associes < 0 Then
                controle_actes_obligatoirement_associes = controle_actes_obligatoirement_associes
                Exit While
            End If

            'Actes automatiques
            If UBound(facfse.prest(saisiefse(ind).prestfac(nombre_acte)).prestaauto, 1) > 0 Then
                For ii As Short = 1 To UBound(facfse.prest(saisiefse(ind).prestfac(nombre_acte)).prestaauto, 1)


                    controle_actes_obligatoirement_associes = controle_actes_obligatoirement_associes_acte(getNomPrestaAuto(facfse.prest(saisiefse(ind).prestfac(nombre_acte)).prestaauto(ii).typepresta), CStr(ind), CStr(-1), CStr(spec))


                    If controle_actes_obligatoirement_associes < 0 Then
                        controle_actes_obligatoirement_associes = controle_actes_obligatoirement_associes
                        Exit While
                    End If

                Next ii
            End If
            nombre_acte = nombre_acte + 1

            If nombre_acte > 201 Then
                Exit While
            End If

        End While

    End Function

    ''' <summary>
    ''' Returns -1 when line ind holds a non-CCAM MPF together with an MAF in another slot. It also
    ''' returns -1 for a non-CCAM CRS, VRS or CRD together with MD, MDD, MDI, MDN, MCG, MCS or MCC
    ''' in another slot; otherwise it returns 0. The other act may be CCAM or not, since only the
    ''' first act's CCAM flag is tested.
    ''' </summary>
    Function controle_actes_non_cumulables(ByRef ind As Object) As Integer

        Dim nombre_actes, nombre_associes As Integer

        controle_actes_non_cumulables = 0
        nombre_actes = 0

        While saisiefse(ind).prestfac(nombre_actes) <> 0
            Select Case facfse.prest(saisiefse(ind).prestfac(nombre_actes)).presta_Renamed
                Case "MPF"
                    If Not facfse.prest(saisiefse(ind).prestfac(nombre_actes)).prestaCCAM Then
                        nombre_associes = 0
                        While saisiefse(ind).prestfac(nombre_associes) <> 0
                            If nombre_associes <> nombre_actes Then
                                If facfse.prest(saisiefse(ind).prestfac(nombre_associes)).presta_Renamed = "MAF" Then
                                    controle_actes_non_cumulables = -1
                                    Exit Function

                                End If
                            End If
                            nombre_associes = nombre_associes + 1
                            If nombre_associes > 201 Then Exit While
                        End While
                    End If

                Case "CRS", "VRS", "CRD"
                    If Not facfse.prest(saisiefse(ind).prestfac(nombre_actes)).prestaCCAM Then

                        nombre_associes = 0
                        While saisiefse(ind).prestfac(nombre_associes) <> 0
                            If nombre_associes <> nombre_actes Then
                                If facfse.prest(saisiefse(ind).prestfac(nombre_associes)).presta_Renamed = "MD" Or facfse.prest(saisiefse(ind).prestfac(nombre_associes)).presta_Renamed = "MDD" Or facfse.prest(saisiefse(ind).prestfac(nombre_associes)).presta_Renamed = "MDI" Or facfse.prest(saisiefse(ind).prestfac(nombre_associes)).presta_Renamed = "MDN" Or facfse.prest(saisiefse(ind).prestfac(nombre_associes)).presta_Renamed = "MCG" Or facfse.prest(saisiefse(ind).prestfac(nombre_associes)).presta_Renamed = "MCS" Or facfse.prest(saisiefse(ind).prestfac(nombre_associes)).presta_Renamed = "MCC" Then
                                    controle_actes_non_cumulables = -1
                                    Exit Function

                                End If
                            End If
                            nombre_associes = nombre_associes + 1
                            If nombre_associes > 201 Then Exit While
                        End While
                    End If

            End Select
            ' This uses the same slot bound as the other controls: at most slots 0 to 201 are
            ' scanned.
            nombre_actes = nombre_actes + 1
            If nombre_actes > 201 Then Exit While

        End While

    End Function

End Module
