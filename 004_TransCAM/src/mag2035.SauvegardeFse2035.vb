' Appends to the Ag2035 exchange file the accounting lines for the care sheet numbered nofse,
' using only stored rows whose SFSE_SIGNEE is false. savfse2035 reads the header from stockage_DES
' and the SSV blocks from stockage_FSE, and decodes the blocks into typeblocs. A first pass over
' the blocks sets the reimbursement flags and amounts, and those values choose between two
' outputs: detailed act lines followed by payment lines ("T" lines), or one summary line ("F").
' The function depends on module-level state set elsewhere: bdd, base_patient,
' varag2035b/varag2035c, the ag_* accounts and options, devisetarif and the ini path tcecini.
' Option Compare Text makes every string comparison here case-insensitive, so the "ATM" test also
' matches "atm".
Option Compare Text
Imports Microsoft.VisualBasic.Compatibility

Partial Module mag2035

    ''' <summary>
    ''' Returns True only after all lines are written. It returns False when the sheet has no stored
    ''' rows, when varag2035b is empty, when the user refuses to erase the file, or when a run-time
    ''' error occurs after the handler is set. nofse is untyped and feeds both the SQL filters and
    ''' the FSE reference. optionsave is only read: the value 1 selects the reference "FSMT".
    ''' </summary>
    Function savfse2035(ByVal nofse, ByRef optionsave) As Boolean
        'si noptionsave= 0et si présence des options tiers2035 et comptee2035 et varag2035b (nom du fichier import/expor 2035
        Dim i As Short
        Dim montantbaserem, montantprisencharsup, montantbaseremb As Double
        Dim impayetiers As Boolean
        Dim nom As String = ""
        Dim prenom As String = ""
        Dim nomprenom As String = ""
        Dim msg As String
        Dim jcp, ibloc, nbslot, longueur As Integer
        Dim scpamo As String = ""
        Dim typeblocs() As InterfaceSSV.SSVBloc

        'variables  Ag2035
        Dim datesoin As String = ""
        Dim journal As String = ""
        Dim modereg As String = ""
        Dim montantacte As String = ""
        Dim montantreg As String = ""
        Dim tauxag As String = ""
        Dim libelle As String = ""
        Dim typeligne As String = ""
        Dim codeacte As String = ""
        Dim montantcompl As String = ""
        Dim compte As String = ""
        Dim tiers As String = ""
        Dim coef As String = ""
        Dim zone1 As String = ""
        Dim zone2 As String = ""
        Dim zone3 As String = ""
        Dim zone4 As String = ""
        Dim typeenreg As String = ""
        Dim devise As String = ""
        Dim montant As String = ""
        Dim datelot As String = ""
        Dim titre As String = ""
        Dim datecourante, coderegime, codecaisse, libelleplus, idlot As String

        Dim dat As Date
        Dim ark As Byte
        Dim typemsg As Short
        Dim reponse As Integer
        Dim numcpoupardetail As Integer
        Dim tauxrembs, jprempcsasp, prisencharge As Short
        Dim nouveaugroupe, reglementdefaut As Boolean
        Dim wl As Integer
        Dim nfact As Integer
        Dim sql_has_stockage As String = ""
        Dim sql_lire_stockage As String = ""
        Dim sqlaffacompt As String = ""
        Dim buffer As New VB6.FixedLengthString(32001)

        Dim chaine, refnumfacture As String

        refnumfacture = ""

        ' The three queries are built by concatenating the number. The paiements rows for this
        ' sheet are used later to find the payment mode of each REG line.
        nfact = nofse
        sql_has_stockage = "select * from stockage_DES where SDES_CODE = " & nfact
        sql_lire_stockage = "select * from stockage_FSE where (SFSE_SIGNEE = false AND SFSE_CODE_STOCK = " & nfact & ") order by SFSE_CODE"
        sqlaffacompt = "select * from paiements where nofse=" & Trim(Str(nfact))

        ' These opens run before On Error GoTo erreur, so a failure here reaches the caller and is
        ' not handled below.
        Dim rs_has_stockage As DAO.Recordset = bdd.OpenRecordset(sql_has_stockage)
        Dim rs_lire_stockage As DAO.Recordset = bdd.OpenRecordset(sql_lire_stockage)
        Dim rspaiements As DAO.Recordset = bdd.OpenRecordset(sqlaffacompt)

        With rs_has_stockage
            ' If either query returns no rows, the function warns with message style 48, resets
            ' reimpression_en_cours, closes all three recordsets and exits with its default False.
            If .EOF Or rs_lire_stockage.EOF Then
                titre = "Transfert vers Ag2035"
                chaine = 48
                msg = "La feuille de soins N° " & nfact & " n'a pas été stockée ou n'est pas signée."
                reponse = MsgBox(msg, chaine, titre)
                reimpression_en_cours = False
                rs_has_stockage.Close()
                rs_has_stockage = Nothing
                rs_lire_stockage.Close()
                rs_lire_stockage = Nothing
                rspaiements.Close()
                rspaiements = Nothing

                Exit Function
            End If
            ' The reference is cut to 8 characters on output, and both formats fit. For example,
            ' nofse 123456 gives "FSE23456", and a stored number 12345678 gives "F2345678".
            If optionsave = 1 Then
                refnumfacture = "FSMT"
            Else
                If .Fields("sdes_no_fact_tla").Value = 0 Then
                    refnumfacture = "FSE" & Right(VB6.Format(nofse, "####0"), 5)
                Else
                    refnumfacture = "F" & Right(VB6.Format(.Fields("sdes_no_fact_tla").Value, "########0"), 7)
                End If
            End If

            ' nomprenom becomes the libelle of every line, cut to 36 characters on output.
            nom = .Fields("sdes_nompatient").Value
            prenom = .Fields("sdes_prenompatient").Value

            nomprenom = Trim(nom) & " " & Trim(prenom)

            ' When the patient exists, the shared dyna_patient is closed and reopened as a dynaset
            ' on that patient. When the patient is not found, dyna_patient is left as it was.
            sqlaffacompt = "select * from patient where identifiant=" & VB6.Format(.Fields("SDES_NOPATIENT").Value, "#######0")
            Dim rspatient As DAO.Recordset = base_patient.OpenRecordset(sqlaffacompt, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If rspatient.EOF And rspatient.BOF Then

            Else

                If dyna_patient IsNot Nothing Then
                    dyna_patient.Close()
                    dyna_patient = Nothing
                End If

                dyna_patient = base_patient.OpenRecordset(sqlaffacompt, DAO.RecordsetTypeEnum.dbOpenDynaset)

            End If

            rspatient.Close()
            rspatient = Nothing

            If rspaiements.EOF And rspaiements.BOF Then
                impayetiers = False
            Else
                impayetiers = True
            End If

            ' Each stored row holds one SSV block buffer. ReDim Preserve keeps one spare slot
            ' beyond ibloc, so after the loop ibloc is the block count and typeblocs(ibloc) is
            ' never filled.
            Do Until rs_lire_stockage.EOF
                ReDim Preserve typeblocs(ibloc + 1)
                typeblocs(ibloc) = InterfaceSSV.SSVBuffer2Bloc(rs_lire_stockage.Fields("sfse_ssvbloc").Value)

                ibloc = ibloc + 1
                rs_lire_stockage.MoveNext()
            Loop
        End With
        rs_lire_stockage.Close()
        rs_lire_stockage = Nothing
        ' These four values are reset before the first pass, because together they decide later
        ' between the detailed and summary exports.
        numcpoupardetail = 0
        jprempcsasp = 0
        prisencharge = 0
        tauxrembs = 0

        ' Only lot, payment-reference and entry blocks are read in this pass. With several entry
        ' blocks, the last one sets numcpoupardetail and tauxrembs, while each amount keeps the
        ' last value assigned to it.
        For jcp = 0 To ibloc - 1
            nbslot = typeblocs(jcp).Type
            nbslot = typeblocs(jcp).FieldsCount
            Select Case typeblocs(jcp).Type
                Case InterfaceSSV.SSVBloc.Codes.TELE1110_ENREG_LOT
                    ' Takes characters 7-8, 5-6 and 3-4 of an eight-digit year-month-day field,
                    ' which yields day/month/two-digit year.
                    datelot = Mid(typeblocs(jcp).Fields(2), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(2), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(2), 3, 2)

                Case InterfaceSSV.SSVBloc.Codes.TELE1410_REF_LOT_PAIEMENT
                    ' scpamo must be read before the entry block, because the 1910 branch tests it
                    ' when choosing which amounts to subtract or keep.
                    scpamo = typeblocs(jcp).Fields(0)

                Case InterfaceSSV.SSVBloc.Codes.TELE1910_ECRITURE
                    numcpoupardetail = Val(typeblocs(jcp).Fields(0))
                    If typeblocs(jcp).Fields(1) = "0" Then
                        tauxrembs = 0
                    Else
                        If scpamo = "1" Then
                            ' The numeric strings are converted to Double implicitly. Example:
                            ' Fields(1)="2500" and Fields(5)="500" with scpamo "1" give 25 - 5 =
                            ' 20. For other scpamo values Fields(2) is subtracted too, so with
                            ' Fields(2)="1000" the result is 10.
                            montantbaseremb = typeblocs(jcp).Fields(1) / 100 - typeblocs(jcp).Fields(5) / 100
                            tauxrembs = 1
                        Else
                            montantbaseremb = typeblocs(jcp).Fields(1) / 100 - typeblocs(jcp).Fields(2) / 100 - typeblocs(jcp).Fields(5) / 100
                            '2 pour le complément a 100%
                            tauxrembs = 1
                        End If

                    End If
                    If typeblocs(jcp).Fields(2) = "0" Then
                        'pas de ticket modérateur
                    Else
                        ' The insurer supplement flag is raised only for scpamo 2, 3 or 5, and
                        ' only when field 2 is not "0".
                        If scpamo = "2" Or scpamo = "3" Or scpamo = "5" Then
                            jprempcsasp = 1
                            montantprisencharsup = typeblocs(jcp).Fields(2) / 100
                        End If
                    End If

                    If typeblocs(jcp).Fields(3) = "0" Then
                    Else
                    End If

                    If typeblocs(jcp).Fields(4) = "0" Then
                    Else
                    End If
                    If typeblocs(jcp).Fields(5) = "0" Then
                    Else
                        ' For scpamo "2" an all-zero eight-character field 5 is also excluded.
                        ' Otherwise scpamo 3, 4 or 5 with a non-"0" field 5 raises the
                        ' complementary flag.
                        If scpamo = "3" Or scpamo = "4" Or scpamo = "5" Or (scpamo = "2" And typeblocs(jcp).Fields(5) <> "00000000") Then
                            prisencharge = 1
                            montantbaserem = typeblocs(jcp).Fields(5) / 100
                        End If
                    End If

                Case InterfaceSSV.SSVBloc.Codes.TELE1450_DATA_DATE
                Case 2100
            End Select
        Next jcp

        ' Without an exchange path nothing is written. The function exits with its default False
        ' after closing the two recordsets still open.
        If varag2035b = "" Then
            rs_has_stockage.Close()
            rs_has_stockage = Nothing
            rspaiements.Close()
            rspaiements = Nothing
            Exit Function
        End If
        ' An empty varag2035c is derived by dropping the last 10 characters of varag2035b and
        ' appending ag2035.ag. A value ending in a backslash is treated as a folder. Any other
        ' value is used unchanged. The result stays in the module variable for later calls.
        If varag2035c = "" Then
            varag2035c = Left(varag2035b, Len(varag2035b) - 10) & "ag2035.ag"
        Else
            If Right(varag2035c, 1) = "\" Then
                varag2035c = varag2035c & "ag2035.ag"
            End If
        End If

        ' In Binary mode FileGet reads at byte position longueur, so ark is the file's last byte.
        ' A last byte of 26 is treated, as the message says, as an export left in the file, and
        ' the user must agree to delete the file before new lines are appended.
        If Dir(varag2035c, FileAttribute.Normal) <> "" And varag2035c <> "" Then
            FileOpen(1, varag2035c, OpenMode.Binary, , , 1)
            longueur = LOF(1)
            If longueur > 0 Then
                FileGet(1, ark, longueur)
                FileClose(1)
                If ark = 26 Then
                    titre = "Attention"
                    msg = "Le fichier d'échange Ag2035 contient le resultat d'un export." & vbLf & vbCr
                    msg = msg & "Voulez vous l'effacer pour enregistrer ?"
                    typemsg = 52
                    reponse = MsgBox(msg, typemsg, titre)
                    If reponse = vbYes Then
                        Kill(varag2035c)
                    Else
                        savfse2035 = False
                        rs_has_stockage.Close()
                        rs_has_stockage = Nothing
                        rspaiements.Close()
                        rspaiements = Nothing
                        Exit Function
                    End If
                End If
            Else
                FileClose(1)
            End If
        End If

        ' These defaults apply to every line unless a branch changes them. zone1 and zone3 are
        ' never assigned in this function, so their quoted fields are written empty.
        typeligne = "A"
        montantcompl = "0.00"
        coef = "1.0"
        ' With option agrefman set to 1, the libelle gets " / FSE" and the last five digits of
        ' nofse. Because the libelle is cut to 36 characters, a long name can lose this suffix.
        If GetPrivateProfileint("options", "agrefman", 0, tcecini) = 1 Then
            libelle = nomprenom & " / FSE" & Right(VB6.Format(nofse, "####0"), 5)
        Else
            libelle = nomprenom
        End If
        ' From here on, any error jumps to erreur, which closes file 1 and the recordsets and
        ' returns False. Lines already appended stay in the file.
        On Error GoTo erreur
        datecourante = ""
        coderegime = ""
        codecaisse = ""
        libelleplus = ""
        ' Example: one entry block with field 0 "1" and only tauxrembs set gives 1 + 0 + 0 = 1,
        ' which takes the summary branch. A field 0 of "2", or a second flag set alongside
        ' tauxrembs, takes this detailed branch.
        If numcpoupardetail > 1 Or tauxrembs + jprempcsasp + prisencharge > 1 Then
            ' In the detailed branch the act lines go to journal "90" with account ag_tiers2035,
            ' third party "GRAP", rate "0" and record type "T".
            tiers = "GRAP"
            modereg = "9"
            journal = "90"
            compte = ag_tiers2035
            tauxag = "0"
            typeenreg = "T"
            ' Every open in this function uses file number 1, so each FileOpen must be matched by
            ' FileClose before the next one.
            FileOpen(1, varag2035c, OpenMode.Append)
            nouveaugroupe = True
            datecourante = ""
            For jcp = 0 To ibloc - 1
                nbslot = typeblocs(jcp).Type
                nbslot = typeblocs(jcp).FieldsCount
                Select Case typeblocs(jcp).Type
                    Case 1110
                        datelot = Mid(typeblocs(jcp).Fields(2), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(2), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(2), 3, 2)
                    Case 1130
                        idlot = typeblocs(jcp).Fields(4)
                    Case 1220
                    Case 1310
                        ' coderegime and codecaisse from this block are passed to codetpamo and
                        ' codetpcomp for the payment lines of this branch.
                        coderegime = typeblocs(jcp).Fields(0)
                        codecaisse = typeblocs(jcp).Fields(1)
                    Case 1321
                    Case 1450
                    Case 1610
                        ' From a 1610 block: the date comes from field 1, the amount is field 5
                        ' divided by 100, the coefficient is field 8 times arrondi1 of field 7
                        ' divided by 100, and the act code is field 3.
                        datesoin = Mid(typeblocs(jcp).Fields(1), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 3, 2)
                        montant = VB6.Format(Val(typeblocs(jcp).Fields(5)) / 100, "########0.00")
                        ' Forces a dot as the decimal separator whatever the locale produced. For
                        ' example, "12,50" has length 5, so position 3 becomes "." and the result
                        ' is "12.50".
                        Mid(montant, Len(montant) - 2, 1) = "."
                        montantacte = montant
                        coef = VB6.Format(Val(typeblocs(jcp).Fields(8)) * arrondi1(Val(typeblocs(jcp).Fields(7)) / 100), "#####0.0")
                        ' The same fix for one decimal: "1,0" has length 3, so position 2 becomes
                        ' "." and the result is "1.0".
                        Mid(coef, Len(coef) - 1, 1) = "."
                        codeacte = Trim(typeblocs(jcp).Fields(3))
                        montantcompl = "0.00"
                        Mid(montantcompl, Len(montantcompl) - 2, 1) = "."
                        If devisetarif = 0 Then
                            devise = 1
                        Else
                            devise = 2
                        End If
                        ' Without option agactsaisie, each 1610 block writes its own line. The
                        ' exception is acts for which acteregroupementccam is true: these are
                        ' written only when ag_optccam2035 is 2.
                        If Not GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                            If acteregroupementccam(codeacte) Then
                                If ag_optccam2035 = 2 Then
                                    ' Each line has 19 comma-separated fields. Text fields are
                                    ' wrapped in doubled quotes, while amounts, rate and
                                    ' coefficient are unquoted. Each field is cut by Left to a
                                    ' fixed width, and an empty field sits before the currency.
                                    PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                                        Left(montantacte, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                                        Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                                        Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                                        Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                                        Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                                End If
                            Else
                                PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                                    Left(montantacte, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                                    Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                                    Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                                    Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                                    Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                            End If
                        Else
                            ' Not applies after the comparison, so this branch runs when
                            ' ag_optccam2035 is not 0 or when the act does not belong to a CCAM
                            ' grouping.
                            If Not ag_optccam2035 = 0 Or Not acteregroupementccam(codeacte) Then
                                ' A date change starts a new group. Later 1610 blocks with the
                                ' same date as a group already written are skipped here, because
                                ' the look-ahead below has already added them into that group's
                                ' line.
                                If datecourante = "" Then
                                    datecourante = datesoin
                                End If
                                If datesoin <> datecourante Then
                                    nouveaugroupe = True
                                    datecourante = datesoin
                                End If
                                If nouveaugroupe Then
                                    nouveaugroupe = False
                                    ' Looks at up to 12 following blocks and folds them into the
                                    ' current line. The loop stops at the first block that does
                                    ' not match.
                                    For wl = 1 To 12
                                        ' And binds tighter than Or. Act blocks 1610, 1620 and
                                        ' 1630 therefore match only on the same care date, while
                                        ' blocks 1810, 1820, 2000, 2010, 2020, 2030 and 3710 match
                                        ' on any date and add nothing.
                                        If (typeblocs(jcp + wl).Type = 1610 Or typeblocs(jcp + wl).Type = 1620 Or typeblocs(jcp + wl).Type = 1630) And
                                            datesoin = Mid(typeblocs(jcp + wl).Fields(1), 7, 2) & "/" & Mid(typeblocs(jcp + wl).Fields(1), 5, 2) & "/" & Mid(typeblocs(jcp + wl).Fields(1), 3, 2) Or
                                            (typeblocs(jcp + wl).Type = 1810 Or typeblocs(jcp + wl).Type = 1820 Or typeblocs(jcp + wl).Type = 2000 Or
                                            typeblocs(jcp + wl).Type = 2010 Or typeblocs(jcp + wl).Type = 2020 Or typeblocs(jcp + wl).Type = 2030 Or
                                            typeblocs(jcp + wl).Type = 3710) Then
                                            If typeblocs(jcp + wl).Type = 1610 Then
                                                ' Example: montantacte "20.00" plus field 5 "1500"
                                                ' gives 35.00. The code grows as "A+B", joining the
                                                ' current code and the new block's field 3.
                                                montant = VB6.Format(Val(montantacte) + Val(typeblocs(jcp + wl).Fields(5)) / 100, "########0.00")
                                                Mid(montant, Len(montant) - 2, 1) = "."
                                                montantacte = montant
                                                codeacte = codeacte & "+" & Trim(typeblocs(jcp + wl).Fields(3))
                                            Else
                                                If typeblocs(jcp + wl).Type = 1620 Or typeblocs(jcp + wl).Type = 1630 Then
                                                    ' A 1620 block takes its amount from field 3 and its
                                                    ' coefficient from field 4. A 1630 block swaps the
                                                    ' two.
                                                    montant = VB6.Format(Val(montantacte) + Val(typeblocs(jcp + wl).Fields(If(typeblocs(jcp + wl).Type = 1620, 3, 4))) / 100, "########0.00")
                                                    Mid(montant, Len(montant) - 2, 1) = "."
                                                    montantacte = montant
                                                    coef = VB6.Format(arrondi1(Val(typeblocs(jcp + wl).Fields(If(typeblocs(jcp + wl).Type = 1620, 4, 3)))), "#####0.0")
                                                    Mid(coef, Len(coef) - 1, 1) = "."
                                                    ' A coefficient of "1.0" appends only the code. A
                                                    ' coefficient of "2.0" with code X appends "+2.0X".
                                                    If coef = "1.0" Then
                                                        codeacte = codeacte & "+" & Trim(typeblocs(jcp + wl).Fields(2))
                                                    Else
                                                        codeacte = codeacte & "+" & coef & Trim(typeblocs(jcp + wl).Fields(2))
                                                    End If
                                                End If
                                            End If
                                        Else
                                            ' On the first non-matching block the group's line is
                                            ' written, with the joined code cut to 8 characters
                                            ' and the coefficient reset to "1.0". Exit For then
                                            ' leaves wl at 12 or below.
                                            If Len(codeacte) > 8 Then
                                                codeacte = Left(codeacte, 8)
                                            End If
                                            coef = "1.0"
                                            PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                                                Left(montantacte, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                                                Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                                                Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                                                Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                                                Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                                            Exit For
                                        End If
                                    Next wl
                                    ' When all 12 following blocks matched, the For ends with wl
                                    ' at 13 and the line for this group is written here.
                                    If wl = 13 Then
                                        If Len(codeacte) > 8 Then
                                            codeacte = Left(codeacte, 8)
                                        End If
                                        coef = "1.0"
                                        PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                                            Left(montantacte, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                                            Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                                            Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                                            Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                                            Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                                    End If
                                End If
                            End If
                        End If
                    Case 1620
                        ' With agactsaisie set, a 1620 block writes nothing of its own and counts
                        ' only through the look-ahead grouping of a 1610 block.
                        If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                        Else
                            datesoin = Mid(typeblocs(jcp).Fields(1), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 3, 2)
                            montant = VB6.Format(Val(typeblocs(jcp).Fields(3)) / 100, "########0.00")
                            Mid(montant, Len(montant) - 2, 1) = "."
                            montantacte = montant
                            coef = VB6.Format(arrondi1(Val(typeblocs(jcp).Fields(4))), "#####0.0")
                            Mid(coef, Len(coef) - 1, 1) = "."
                            codeacte = Trim(typeblocs(jcp).Fields(2))
                            montantcompl = "0.00"
                            Mid(montantcompl, Len(montantcompl) - 2, 1) = "."
                            If devisetarif = 0 Then
                                devise = 1
                            Else
                                devise = 2
                            End If
                            ' Each 1620 block that is not "ATM" writes its own line, with its
                            ' amount from field 3 and its coefficient from field 4.
                            If codeacte <> "ATM" Then
                                PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                                    Left(montantacte, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                                    Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                                    Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                                    Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                                    Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                            End If
                        End If
                    Case 1630
                        ' This mirrors the 1620 case, but reads the amount from field 4 and the
                        ' coefficient from field 3.
                        If GetPrivateProfileint("options", "agactsaisie", 0, tcecini) = 1 Then
                        Else
                            datesoin = Mid(typeblocs(jcp).Fields(1), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 3, 2)
                            montant = VB6.Format(Val(typeblocs(jcp).Fields(4)) / 100, "########0.00")
                            Mid(montant, Len(montant) - 2, 1) = "."
                            montantacte = montant
                            coef = VB6.Format(arrondi1(Val(typeblocs(jcp).Fields(3))), "#####0.0")
                            Mid(coef, Len(coef) - 1, 1) = "."
                            codeacte = Trim(typeblocs(jcp).Fields(2))
                            montantcompl = "0.00"
                            Mid(montantcompl, Len(montantcompl) - 2, 1) = "."
                            If devisetarif = 0 Then
                                devise = 1
                            Else
                                devise = 2
                            End If
                            If codeacte <> "ATM" Then
                                PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                                    Left(montantacte, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                                    Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                                    Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                                    Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                                    Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                            End If
                        End If
                    Case 2100
                        ' When ag_optccam2035 is 0, the line is written again with the last date,
                        ' amount and coefficient. Only the act code changes, taken from field 1 of
                        ' the 2100 block.
                        If ag_optccam2035 = 0 Then
                            codeacte = typeblocs(jcp).Fields(1)
                            PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                                Left(montantacte, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                                Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                                Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                                Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                                Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                        End If
                End Select
            Next jcp
            ' The act lines are closed out, and the file is reopened in append mode for the
            ' payment lines that follow.
            FileClose(1)
            montantcompl = "0.00"
            FileOpen(1, varag2035c, OpenMode.Append)
            ' With no reimbursement, a single zero REG line goes to journal "01" with account
            ' ag_comptee2035 and rate 100. Payment lines put a quoted zone4 where act lines leave
            ' an empty field.
            If tauxrembs = 0 Then
                montant = VB6.Format(0, "######0.00")
                Mid(montant, Len(montant) - 2, 1) = "."
                montantreg = montant
                devise = "2"
                datesoin = Trim(VB6.Format(datelot, "dd/mm/yy"))
                codeacte = "REG"
                tiers = ""
                zone2 = ""
                zone4 = ""
                journal = "01"
                compte = ag_comptee2035
                tauxag = "100"
                coef = "1.0"
                modereg = "9"
                PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                    Left(montantreg, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                    Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                    Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                    Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                    Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,""" & Trim(zone4) & """,""" & Left(devise, 1) & """")
            Else
                ' The first pass sets tauxrembs only to 0 or 1, so this loop runs at most once. It
                ' writes a REG line only when arrondi1 of montantbaseremb is above zero.
                For i = 1 To tauxrembs
                    If arrondi1(montantbaseremb) > 0 Then
                        montant = VB6.Format(montantbaseremb, "######0.00")
                        Mid(montant, Len(montant) - 2, 1) = "."
                        montantreg = montant
                        devise = "2"
                        datesoin = Trim(VB6.Format(datelot, "dd/mm/yy"))
                        codeacte = "REG"
                        tiers = ""
                        zone2 = ""
                        zone4 = ""
                        journal = "01"
                        compte = ag_comptee2035
                        tauxag = "100"
                        coef = "1.0"
                        reglementdefaut = False
                        ' The payment mode comes from the first paiements row whose montantpaye
                        ' equals the dotted amount, for example "montantpaye=20.00". With no row,
                        ' no match or a null mode, the ini default is used instead.
                        If rspaiements.RecordCount = 0 Then
                            reglementdefaut = True
                        Else
                            rspaiements.MoveFirst()
                            rspaiements.FindFirst("montantpaye=" & montant)
                            If rspaiements.NoMatch Then
                                reglementdefaut = True
                            Else
                                If IsDBNull(rspaiements.Fields("modereglement").Value) Then
                                    reglementdefaut = True
                                End If
                            End If
                        End If
                        If reglementdefaut Then
                            ' Option defautreglement values 0 to 4 map to modes "0", "6", "9", "7"
                            ' and "1". Any other value leaves modereg as set earlier, which is "9"
                            ' in this branch.
                            Select Case GetPrivateProfileint("options", "defautreglement", 0, tcecini)
                                Case 0
                                    modereg = "0"
                                Case 1
                                    modereg = "6"
                                Case 2
                                    modereg = "9"
                                Case 3
                                    modereg = "7"
                                Case 4
                                    modereg = "1"
                            End Select
                        Else
                            ' A stored mode of 1 is written as "7". Any other stored value is
                            ' formatted as an integer, and only its first character is output.
                            If rspaiements.Fields("modereglement").Value = 1 Then
                                modereg = "7"
                            Else
                                modereg = Format(rspaiements.Fields("modereglement").Value, "0")
                            End If
                        End If
                        PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                            Left(montantreg, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                            Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                            Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                            Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                            Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,""" & Trim(zone4) & """,""" & Left(devise, 1) & """")
                    End If
                Next i
            End If
            FileClose(1)
            ' The insurer line is written only for scpamo 2, 3 or 5 with a nonzero field 2. Its
            ' third party is "CPAM", or the codetpamo result built from the 1310 regime and fund
            ' with centre "0000" when option gerecodetpamo is set.
            If jprempcsasp > 0 And montantprisencharsup > 0 Then
                montant = VB6.Format(montantprisencharsup, "######0.00")
                Mid(montant, Len(montant) - 2, 1) = "."
                montantreg = montant
                datesoin = Trim(VB6.Format(datelot, "dd/mm/yy"))
                codeacte = "REG"
                modereg = "9"
                journal = "90"
                compte = ag_tiers2035
                tauxag = "0"
                zone2 = ""
                If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                    tiers = "CPAM"
                Else
                    tiers = codetpamo(coderegime, codecaisse, "0000")
                End If
                coef = "1.0"
                If devisetarif = 0 Then
                    devise = "1"
                Else
                    devise = "2"
                End If
                FileOpen(1, varag2035c, OpenMode.Append)
                PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                    Left(montantreg, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                    Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                    Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                    Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                    Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                FileClose(1)
            End If
                ' The complementary line is written whether or not an insurer line was written.
                If prisencharge > 0 And montantbaserem > 0 Then
                    ' montantbaserem is the field 5 amount kept by the first pass. The line goes
                    ' to account ag_mut2035, and its third party depends on option gerecodetpcomp.
                    montant = VB6.Format(montantbaserem, "######0.00")
                    Mid(montant, Len(montant) - 2, 1) = "."
                    montantreg = montant
                    datesoin = Trim(VB6.Format(datelot, "dd/mm/yy"))
                    codeacte = "REG"
                    modereg = "9"
                    journal = "90"
                    ' The complementary line uses the same currency rule as the insurer line.
                    If devisetarif = 0 Then
                        devise = "1"
                    Else
                        devise = "2"
                    End If
                    compte = ag_mut2035
                    tauxag = "0"
                    zone2 = ""
                    If GetPrivateProfileint("options", "gerecodetpcomp", 0, tcecini) = 0 Then
                        tiers = "CPAM"
                    Else
                        tiers = codetpcomp("1", coderegime, codecaisse, "0000")
                    End If
                    coef = "1.0"
                    FileOpen(1, varag2035c, OpenMode.Append)
                    PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                        Left(montantreg, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                        Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                        Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                        Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                        Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
                    FileClose(1)
                End If
        Else
            ' The summary branch writes a single "F" line for the whole sheet after scanning every
            ' block.
            coef = "1.0"
            typeenreg = "F"
            For jcp = 0 To ibloc - 1
                nbslot = typeblocs(jcp).Type
                nbslot = typeblocs(jcp).FieldsCount
                Select Case typeblocs(jcp).Type
                    Case 1110
                        ' Unlike the detailed branch, this date keeps the four-digit year from
                        ' characters 1-4.
                        datelot = Mid(typeblocs(jcp).Fields(2), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(2), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(2), 1, 4)
                    Case 1130
                        idlot = typeblocs(jcp).Fields(4)
                    Case 1220
                    Case 1310
                    Case 1321
                    Case 1450
                    Case 1610
                        numcpoupardetail = numcpoupardetail + 1
                        ' Each act block overwrites dat, coef, codeacte and montantreg. The
                        ' summary line therefore carries the date, code and coefficient of the
                        ' last act block.
                        dat = CDate(Mid(typeblocs(jcp).Fields(1), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 3, 2))
                        coef = VB6.Format(Val(typeblocs(jcp).Fields(8)) * arrondi1(Val(typeblocs(jcp).Fields(7)) / 100), "#####0.0")
                        Mid(coef, Len(coef) - 1, 1) = "."
                        ' All three options read field 3. Any other value of ag_optccam2035 keeps
                        ' the previous codeacte.
                        Select Case ag_optccam2035
                            Case 0
                                codeacte = Trim(typeblocs(jcp).Fields(3))
                            Case 1
                                codeacte = Trim(typeblocs(jcp).Fields(3))
                            Case 2
                                codeacte = Trim(typeblocs(jcp).Fields(3))
                        End Select
                        ' The amount follows a priority order: the act's own amount when tauxrembs
                        ' is 1, then the insurer supplement, then the complementary amount, and
                        ' otherwise zero.
                        If tauxrembs = 1 Then
                            montant = VB6.Format(Val(typeblocs(jcp).Fields(5)) / 100, "######0.00")
                        ElseIf jprempcsasp = 1 Then
                            montant = VB6.Format(Val(CStr(montantprisencharsup)), "######0.00")
                        ElseIf prisencharge = 1 Then
                            montant = VB6.Format(Val(CStr(montantbaserem)), "######0.00")
                        Else
                            montant = VB6.Format(0, "######0.00")
                        End If
                        Mid(montant, Len(montant) - 2, 1) = "."
                        montantreg = montant
                    Case 1620
                        numcpoupardetail = numcpoupardetail + 1
                        ' This mirrors the 1610 case for 1620 blocks: field 2 is the code, field 3
                        ' the amount and field 4 the coefficient.
                        dat = CDate(Mid(typeblocs(jcp).Fields(1), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 3, 2))
                        Select Case ag_optccam2035
                            Case 0
                                codeacte = Trim(typeblocs(jcp).Fields(2))
                            Case 1
                                codeacte = Trim(typeblocs(jcp).Fields(2))
                            Case 2
                                codeacte = Trim(typeblocs(jcp).Fields(2))
                        End Select
                        coef = VB6.Format(arrondi1(Val(typeblocs(jcp).Fields(4))), "#####0.0")
                        Mid(coef, Len(coef) - 1, 1) = "."
                        If tauxrembs = 1 Then
                            montant = VB6.Format(Val(typeblocs(jcp).Fields(3)) / 100, "######0.00")
                        ElseIf jprempcsasp = 1 Then
                            montant = VB6.Format(Val(CStr(montantprisencharsup)), "######0.00")
                        ElseIf prisencharge = 1 Then
                            montant = VB6.Format(Val(CStr(montantbaserem)), "######0.00")
                        Else
                            montant = VB6.Format(0, "######0.00")
                        End If
                        Mid(montant, Len(montant) - 2, 1) = "."
                        montantreg = montant
                    Case 1630
                        numcpoupardetail = numcpoupardetail + 1
                        ' For 1630 blocks the roles of fields 3 and 4 are swapped compared with
                        ' 1620 blocks.
                        dat = CDate(Mid(typeblocs(jcp).Fields(1), 7, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 5, 2) & "/" & Mid(typeblocs(jcp).Fields(1), 3, 2))
                        Select Case ag_optccam2035
                            Case 0
                                codeacte = Trim(typeblocs(jcp).Fields(2))
                            Case 1
                                codeacte = Trim(typeblocs(jcp).Fields(2))
                            Case 2
                                codeacte = Trim(typeblocs(jcp).Fields(2))
                        End Select
                        coef = VB6.Format(arrondi1(Val(typeblocs(jcp).Fields(3))), "#####0.0")
                        Mid(coef, Len(coef) - 1, 1) = "."
                        If tauxrembs = 1 Then
                            montant = VB6.Format(Val(typeblocs(jcp).Fields(4)) / 100, "######0.00")
                        ElseIf jprempcsasp = 1 Then
                            montant = VB6.Format(Val(CStr(montantprisencharsup)), "######0.00")
                        ElseIf prisencharge = 1 Then
                            montant = VB6.Format(Val(CStr(montantbaserem)), "######0.00")
                        Else
                            montant = VB6.Format(0, "######0.00")
                        End If
                        Mid(montant, Len(montant) - 2, 1) = "."
                        montantreg = montant
                    Case 2100
                End Select
            Next jcp
            ' The summary date is the date of the last act block read.
            datesoin = Trim(VB6.Format(dat, "dd/mm/yy"))
            ' For scpamo 2, 3 or 5, the line goes to journal "90" with account ag_tiers2035. When
            ' gerecodetpamo is set, the third party is built from the regime, caisse and centre
            ' text boxes of Formsoin, so it depends on what that form currently shows.
            If scpamo = "2" Or scpamo = "3" Or scpamo = "5" Then
                modereg = "9"
                journal = "90"
                compte = ag_tiers2035
                tauxag = "0"
                If GetPrivateProfileint("options", "gerecodetpamo", 0, tcecini) = 0 Then
                    tiers = "CPAM"
                Else
                    tiers = codetpamo((My.Forms.Formsoin.regime.Text), (My.Forms.Formsoin.caisse.Text), (My.Forms.Formsoin.centre.Text))
                End If
                tauxag = "0"
                zone2 = ""
                zone4 = ""
            Else
                ' With no reimbursement, the line goes to journal "01" with account ag_comptee2035
                ' and payment mode "9".
                If tauxrembs = 0 Then
                    modereg = "9"
                    journal = "01"
                    compte = ag_comptee2035
                    tauxag = "100"
                    tiers = ""
                    zone2 = ""
                    zone4 = ""
                Else
                    ' This is the same payment-mode lookup as in the detailed branch, but here it
                    ' is keyed on the amount of the last act block.
                    reglementdefaut = False
                    If rspaiements.RecordCount = 0 Then
                        reglementdefaut = True
                    Else
                        rspaiements.MoveFirst()
                        rspaiements.FindFirst("montantpaye=" & montant)
                        If rspaiements.NoMatch Then
                            reglementdefaut = True
                        Else
                            If IsDBNull(rspaiements.Fields("modereglement").Value) Then
                                reglementdefaut = True
                            End If
                        End If
                    End If
                    If reglementdefaut Then
                        Select Case GetPrivateProfileint("options", "defautreglement", 0, tcecini)
                            Case 0
                                modereg = "0"
                            Case 1
                                modereg = "6"
                            Case 2
                                modereg = "9"
                            Case 3
                                modereg = "7"
                            Case 4
                                modereg = "1"
                        End Select
                    Else
                        If rspaiements.Fields("modereglement").Value = 1 Then
                            modereg = "7"
                        Else
                            modereg = Format(rspaiements.Fields("modereglement").Value, "0")
                        End If
                    End If
                    i = 1
                    zone2 = ""
                    zone4 = ""
                    journal = "01"
                    compte = ag_comptee2035
                    tauxag = "100"
                End If
            End If
            montantcompl = "0.00"
            Mid(montantcompl, Len(montantcompl) - 2, 1) = "."
            ' The file is opened with shared access for this one line. The currency is then forced
            ' to "2" whatever devisetarif holds.
            FileOpen(1, varag2035c, OpenMode.Append, OpenAccess.Default, OpenShare.Shared)
            devise = "2"
            PrintLine(1, """" & Left(datesoin, 8) & """,""" & Left(journal, 2) & """,""" & Left(modereg, 1) & """," &
                Left(montantreg, 10) & "," & Left(tauxag, 3) & ",""" & Left(libelle, 36) & """,""" &
                Left(refnumfacture, 8) & """,""" & Left(typeligne, 1) & """,""" & Left(codeacte, 8) & """," &
                Left(montantcompl, 10) & ",""" & Left(compte, 4) & """,""" & Left(Trim(tiers), 8) & """," &
                Left(coef, 8) & ",""" & Left(zone1, 1) & """,""" & Left(zone2, 8) & """,""" &
                Left(typeenreg, 1) & """,""" & Left(zone3, 1) & """,,""" & Left(devise, 1) & """")
            FileClose(1)
        End If
        ' This is the normal exit. rs_lire_stockage was already released after decoding, which is
        ' why it is checked for Nothing.
        rs_has_stockage.Close()
        rs_has_stockage = Nothing
        If rs_lire_stockage IsNot Nothing Then
            rs_lire_stockage.Close()
            rs_lire_stockage = Nothing
        End If
        rspaiements.Close()
        rspaiements = Nothing
        savfse2035 = True
        Exit Function

erreur:
        ' Error 3051 gets a message asking the user to close an open AG2035 session. Every other
        ' error shows its number and the sheet number. Both cases continue at sortie, which clears
        ' the error.
        Select Case Err.Number
            Case 3051
                MsgBox("Une session d'AG2035 est ouverte !" & vbCrLf & "Fermer cette session pour comptabiliser des actes.", MsgBoxStyle.Critical, "Attention")
                Resume sortie
        End Select
        MsgBox("Lien Ag2035 Erreur n° " & Err.Number & ". impossible enregistrement! facture " & nofse, MsgBoxStyle.Critical, "Annulé")
        Resume sortie
sortie:
        ' On Error Resume Next lets the cleanup go on even if file 1 is not open or a recordset is
        ' already closed.
        savfse2035 = False
        On Error Resume Next
        FileClose(1)
        If rs_has_stockage IsNot Nothing Then
            rs_has_stockage.Close()
            rs_has_stockage = Nothing
        End If
        If rs_lire_stockage IsNot Nothing Then
            rs_lire_stockage.Close()
            rs_lire_stockage = Nothing
        End If
        If rspaiements IsNot Nothing Then
            rspaiements.Close()
            rspaiements = Nothing
        End If
    End Function

End Module
