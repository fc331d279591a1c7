' Backs the CCAM detail entry screen: lookups against the Fisisv32 reference tables for modifiers
' and their rates, checks that typed procedure codes exist in the tnb table and are not mutually
' incompatible, and transfer of the edited work lines into the invoice. The work arrays
' facfse.wprest and facfse.wprestCCAM are filled elsewhere and read here. Their bounds come from
' the public counters wmaxlign and wmaxLignCCAM. DET_StockageTravail copies them into facfse.prest
' through each line's wnoprestfac slot. lecturefichier separately scans a fixed-position text file
' to fill the CCAMhorscab list with acts that CCAM_ActeExiste does not report for today.
Option Compare Text
Imports Microsoft.VisualBasic.Compatibility
Imports System.Windows.Forms.ListViewItem
Module mdetailCCAM
    Public wmaxlign As Integer
    Public wmaxLign_origine As Integer
    ''' <summary>
    ''' Upper bound of the CCAM work-line loop; DET_StockageTravail also uses it to update act
    ''' frequencies.
    ''' </summary>
    Public wmaxLignCCAM As Integer
    ''' <summary>
    ''' CCAM lines numbered above this value are treated as new, so DET_StockageTravail gives them a
    ''' new invoice slot and a new entry-table slot. Lines at or below it reuse their existing
    ''' wnoprestfac.
    ''' </summary>
    Public wmaxLignCCAM_origine As Integer
    Public indexWork As Integer
    Public enChargementDetCCAM As Boolean
    Public indexAjoutCCAM As Integer
    ''' <summary>
    ''' Group buffer shared by both modifier lookups; each clears it with SupprimerChamps before
    ''' use, so neither relies on what the other left in it.
    ''' </summary>
    Public gsvmotcle As New GroupeSV
    Public bExecutant As Boolean
    Public bNGAP As Boolean
    Public bCCAM As Boolean
    Public nbLignesSaisieNGAP As Integer
    Public nbLignesSaisieCCAM As Integer
    Public nbMaxLignesSaisieNGAP As Integer
    Public nbMaxLignesSaisieCCAM As Integer
    ''' <summary>
    ''' Fixed-length record of 129 characters, marshalled as a by-value char array.
    ''' </summary>
    Public Structure record
        <VBFixedString(129), System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.ByValArray, SizeConst:=129)> Public ligne() As Char
    End Structure
    Public Structure tablibccam
        Dim code() As String
        Dim libelle() As String
    End Structure
    Public Structure tcodelib
        Dim code As String
        Dim libelle As String
    End Structure
    ''' <summary>
    ''' Returns True and puts the label in libelle when code is found among the fields returned for
    ''' table TB11-3 at today's date; returns False after all returned structures are read without a
    ''' match.
    ''' </summary>
    Function modificateur_autoriseCCAM(ByRef code As String, ByRef libelle As Object) As Boolean
        Dim i, j, resultat As Integer
        Dim temp As VB6.FixedLengthString

        ' One 1000-character buffer is reused for every structure read below.
        temp = New VB6.FixedLengthString(1000)

        resultat = Fisisv32.FISISV_SRT_CommencerZoneEntree()
        Fisisv32.TrapSSVError(resultat)

        '==> Initialisation
        gsvmotcle.SupprimerChamps()
        ' The date is passed as yyyymmdd from Now, so the lookup always uses the table as valid
        ' today.
        resultat = Fisisv32.FISISV_SRT_ConsulterDonnee("TB11-3", VB6.Format(Now, "yyyymmdd"))
        Fisisv32.TrapSSVError(resultat)


        i = 0
        Do
            ' Refilled with null characters before each read so a shorter structure cannot carry
            ' leftover text from the previous one.
            temp.Value = New String(Chr(0), 1000)
            resultat = FISISV_RecupStruct(i, temp.Value, 1000)
            If (resultat > 0) Then
                i = i + 1

                gsvmotcle.Buffer = temp.Value

                ' Fields are read as pairs, code then label: the extra increment inside the loop
                ' plus the For step move j by two, so j takes 0, 2, 4… and Champ(j + 1) is the
                ' label of the code at Champ(j).
                For j = 0 To gsvmotcle.NombreDeChamps - 1
                    If (code = gsvmotcle.Champ(j)) Then
                        libelle = gsvmotcle.Champ(j + 1)
                        Return True
                    End If
                    j = j + 1 'passe au champ suivant
                Next j
            End If
        Loop While resultat > 0
        ' Reached once FISISV_RecupStruct returns zero or less, meaning the index ran past the
        ' last structure.
        Return False
    End Function
    ''' <summary>
    ''' Sends an input group of type 3121 holding "A" before consulting table TB11-2 for today, then
    ''' reads only the first returned structure. Its first field becomes taux when the group type is
    ''' 3130 or 3114.
    ''' </summary>
    Function taux_modificateurCCAM(ByRef code As Object, ByRef taux As Object) As Boolean
        Dim i, resultat As Integer
        Dim temp As VB6.FixedLengthString

        temp = New VB6.FixedLengthString(10000)

        resultat = Fisisv32.FISISV_SRT_CommencerZoneEntree()
        Fisisv32.TrapSSVError(resultat)


        '==> Initialisation
        gsvmotcle.SupprimerChamps()
        ' The input zone opened above must be completed with this group before ConsulterDonnee is
        ' called, otherwise the query runs without it.
        gsvmotcle.TypeDeGroupe = 3121
        gsvmotcle.AjouterChamp("A")
        resultat = Fisisv32.FISISV_SRT_CompleterZoneEntree(gsvmotcle.Buffer, gsvmotcle.Taillebuffer)
        Fisisv32.TrapSSVError(resultat)

        resultat = Fisisv32.FISISV_SRT_ConsulterDonnee("TB11-2", VB6.Format(Now, "yyyymmdd"))
        Fisisv32.TrapSSVError(resultat)

        ' The return value of this read is not passed to TrapSSVError; the type test below decides
        ' whether a usable result came back.
        resultat = Fisisv32.FISISV_RecupStruct(0, temp.Value, 10000)
        gsvmotcle.Buffer = temp.Value
        ' The loop returns on its first pass, so only Champ(0) is ever used; with zero fields it
        ' falls through to False.
        If gsvmotcle.TypeDeGroupe = 3130 Or gsvmotcle.TypeDeGroupe = 3114 Then
            For i = 0 To gsvmotcle.NombreDeChamps - 1
                taux = gsvmotcle.Champ(i)
                Return True
            Next i
        End If
        taux_modificateurCCAM = False
    End Function
    ''' <summary>
    ''' Maps the invoice's yes/no flags to a two-letter nature code, with the first flag set to "O"
    ''' winning. For example, with both acctfse and matfse at "O" the result is "AT". With Option
    ''' Compare Text a lower-case "o" also matches.
    ''' </summary>
    Function CodeNatureAssurance() As String

        If (Strfse.facfse.ident.acctfse = "O") Then
            Return "AT"
        ElseIf (Strfse.facfse.ident.matfse = "O") Then
            Return "MA"
        ElseIf (Strfse.facfse.ident.prevention = "O") Then
            Return "PM"
        ElseIf (Strfse.facfse.ident.SMGfse = "O") Then
            Return "SG"
        Else
            Return "AS"
        End If

    End Function
    ''' <summary>
    ''' Tells whether the prestation code is in the fixed list below. The Boolean is returned as
    ''' Short, so a match gives -1 and no match gives 0.
    ''' </summary>
    Function prestationrmoCCAM(ByRef rpresta As Object) As Short
        ' Option Compare Text makes these tests case-insensitive, so "cs" matches "CS".
        If rpresta = "C" Or rpresta = "CS" Or rpresta = "CSC" Or rpresta = "CNP" Or rpresta = "K" Or rpresta = "KA" Or rpresta = "KC" Or rpresta = "KE" Or rpresta = "SCM" Or rpresta = "VA" Or rpresta = "V" Or rpresta = "VS" Or rpresta = "VNP" Or rpresta = "Z" Or rpresta = "ZN" Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Returns True only when presta is numeric after trimming and at least one tnb row has that
    ''' code.
    ''' </summary>
    Function controleexistetnbCCAM(ByRef presta As Object) As Boolean
        Dim RS As DAO.Recordset
        Dim requeteSQL As String
        Dim resul As Boolean

        resul = True
        ' The numeric test runs first because the value is concatenated into the SQL text
        ' unquoted.
        If Not IsNumeric(Trim(presta)) Then Return False
        requeteSQL = "select * from tnb where code=" & Trim(presta) & " order by code"
        RS = accesbd32.base_tnbio.OpenRecordset(requeteSQL, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        ' A snapshot that is both at EOF and BOF has no rows.
        If RS.EOF And RS.BOF Then
            resul = False
        End If
        RS.Close()
        Return resul
    End Function

    ''' <summary>
    ''' Entry 0 of l_Tab holds the count of codes, and entries 1 to that count hold the codes. Each
    ''' entry whose code has no tnb row, or whose codesincompatibles text contains one of the codes
    ''' from its own position onward, gets incompatibilite set. The function returns True if any
    ''' entry was flagged.
    ''' </summary>
    Function EstCeIncompatibleCCAM(ByRef l_Tab() As MDetail.tableaupresta, ByRef Based As DAO.Database) As Boolean
        Dim resultat As Boolean
        Dim RS As DAO.Recordset
        Dim code, j As Integer
        Dim chaine As String
        Dim x, y As Object
        Dim wlignedebut As Short
        Dim i As Object
        resultat = False
        ' The count stored in slot 0 by the caller sets the loop bound; an empty list (count 0)
        ' runs no query and returns False.
        wlignedebut = l_Tab(0).code
        For i = 1 To wlignedebut
            code = Val(l_Tab(i).code)
            ' Val turns a non-numeric code into 0, so the query still runs and usually finds no
            ' row.
            RS = Based.OpenRecordset("select code, codesincompatibles from tnb where tnb.code =" + Trim(code) + ";")

            ' A code missing from tnb is flagged in the same way as an incompatible one.
            If RS.EOF Then
                resultat = True
                l_Tab(i).incompatibilite = True
            Else
                If IsDBNull(RS.Fields("codesincompatibles").Value) Then
                    chaine = ""
                Else
                    chaine = RS.Fields("codesincompatibles").Value
                    ' The scan starts at i itself, so a code listed in its own incompatibility
                    ' text also flags it.
                    For j = i To wlignedebut
                        ' Codes are padded to four digits before the substring search, for example
                        ' 12 becomes "0012", so they must appear in that form in
                        ' codesincompatibles.
                        y = VB6.Format(Val(l_Tab(j).code), "0000")
                        x = InStr(1, chaine, y, CompareMethod.Text)
                        If x <> 0 Then
                            resultat = True
                            l_Tab(i).incompatibilite = True
                        End If
                    Next j
                End If
            End If
            RS.Close()
        Next i
        Return resultat

    End Function
    ''' <summary>
    ''' Validates a detail string of numeric codes joined by "+". Each code is checked with
    ''' controleexistetnb, and the whole set is checked with EstCeIncompatible. The function returns
    ''' False on the first failure and True otherwise.
    ''' </summary>
    Function controleprestadetCCAM(ByRef detail As Object) As Boolean
        Dim l, j, k As Short
        Dim code As Object

        ' The checks apply only when field 13 of the current situation equals 37 and detail is not
        ' empty; in every other case the function returns True untouched.
        If vbcartecps.situcps(vbcartecps.situec).Fields(13) = 37 And detail <> "" Then
            '==> Dans le cadre de la saisie de la detail ne pas prendre en
            'compte le controle de présence
            ReDim tableau(1)

            j = 0
            l = 1
            ' Worked example "12+34+5": k=3 gives "12", l becomes 4 and k=6 gives "34", l becomes
            ' 7 and k=0 ends the loop, and the tail from l=7 gives "5", so tableau(0).code is 3.
            k = InStr(1, detail, "+")
            If k > 0 Then
                ' The k < Len test stops at a trailing "+": for "12+" k equals the length, the
                ' loop is skipped, and k stays non-zero, so the Else below returns False.
                Do While k > 0 And k < Len(detail)
                    If Not IsNumeric(Mid(detail, l, k - l)) Then Return False
                    code = Mid(detail, l, k - l)
                    If controleexistetnb(code) = False Then Return False
                    j = j + 1
                    ReDim Preserve tableau(j + 1)
                    tableau(j).code = Mid(detail, l, k - l)
                    l = k + 1
                    k = InStr(l, detail, "+")
                Loop
                '==> Dernière presta
                If k = 0 Then
                    If Not IsNumeric(Mid(detail, l, Len(detail) - l + 1)) Then Return False
                    code = Mid(detail, l, Len(detail) - l + 1)
                    If controleexistetnb(code) = False Then Return False
                    j = j + 1
                    ReDim Preserve tableau(j + 1)
                    tableau(j).code = Mid(detail, l, Len(detail) - l + 1)
                Else
                    Return False
                End If
                ' Slot 0 carries the count, in the layout EstCeIncompatible expects.
                tableau(0).code = j
                If EstCeIncompatible(tableau, accesbd32.base_tnbio) = True Then Return False

            Else
                ' A single code without "+" is only tested for being numeric and present in tnb,
                ' with no incompatibility check.
                If Not IsNumeric(detail) Then Return False
                If controleexistetnb(detail) = False Then Return False
            End If
        End If
        Return True
    End Function
    ''' <summary>
    ''' Commits the detail screen into the invoice. It fills in the line executant, copies each NGAP
    ''' work line and then each CCAM work line into facfse.prest, and computes the AMO refund per
    ''' CCAM line. It then attaches forced-control rules and raises act frequencies. The forcing
    ''' lists are reset in the CCAM loop, so that loop must run before the forcing loop.
    ''' </summary>
    Sub DET_StockageTravail()
        Dim i, j As Integer
        Dim m As Short
        Dim p As Integer
        Dim k As Integer = 0
        ' The identifier is split as its first eight characters plus its last one, for example
        ' "123456789" gives numident "12345678" and cleident "9"; the other executant fields come
        ' from FrmDetailsExecutant.
        If Trim(frmdetailCCAM.Text1.Text) <> "" Then
            saisiefse(indc).executantligne.numident = Microsoft.VisualBasic.Left(frmdetailCCAM.Text1.Text, 8)
            saisiefse(indc).executantligne.cleident = Microsoft.VisualBasic.Right(frmdetailCCAM.Text1.Text, 1)

            saisiefse(indc).executantligne.specia = Trim(FrmDetailsExecutant.specialite)
            saisiefse(indc).executantligne.zonetarif = Trim(FrmDetailsExecutant.zoneTarifaire)
            saisiefse(indc).executantligne.condexer = Trim(FrmDetailsExecutant.conditionExercice)
            saisiefse(indc).executantligne.codeconv = Trim(Val(FrmDetailsExecutant.codeConvention))
            saisiefse(indc).executantligne.RPPS = Trim(FrmDetailsExecutant.rpps)
            saisiefse(indc).executantligne.structure_Renamed = Trim(FrmDetailsExecutant.numero_structure)
        Else
            saisiefse(indc).executantligne.numident = ""
            saisiefse(indc).executantligne.cleident = ""
            saisiefse(indc).executantligne.specia = ""
            saisiefse(indc).executantligne.zonetarif = ""
            saisiefse(indc).executantligne.condexer = ""
            saisiefse(indc).executantligne.codeconv = ""
            saisiefse(indc).executantligne.RPPS = ""
            saisiefse(indc).executantligne.structure_Renamed = ""
        End If


        ' The w-prefixed fields hold the values being edited and are only made current here.
        saisiefse(indc).ald = saisiefse(indc).wald
        saisiefse(indc).lieuexec = saisiefse(indc).wlieuexec
        saisiefse(indc).lieuexercice = frmdetailCCAM.NoFINESS.Text
        saisiefse(indc).identreseau = frmdetailCCAM.IdFiliere.Text

        '==> Boucle sur tableau des prestations
        For i = 1 To wmaxlign
            If utilisationSTS = True Then
                facfse.prest(facfse.wprest(i).wnoprestfac).rembcomp = 0
            End If
            facfse.prest(facfse.wprest(i).wnoprestfac).qualifdep = facfse.wprest(i).wqualifdep
            facfse.prest(facfse.wprest(i).wnoprestfac).complementp = facfse.wprest(i).wcomplementp
            facfse.prest(facfse.wprest(i).wnoprestfac).montantpaye = facfse.wprest(i).wmontantpaye
            facfse.prest(facfse.wprest(i).wnoprestfac).rmo = facfse.wprest(i).wrmo
            facfse.prest(facfse.wprest(i).wnoprestfac).codjustif = facfse.wprest(i).wcodjustif
            facfse.prest(facfse.wprest(i).wnoprestfac).ep = facfse.wprest(i).wep
            facfse.prest(facfse.wprest(i).wnoprestfac).datep = facfse.wprest(i).wdatep
            facfse.prest(facfse.wprest(i).wnoprestfac).detaildent = facfse.wprest(i).wdetaildent
            facfse.prest(facfse.wprest(i).wnoprestfac).denombrement = facfse.wprest(i).wdenombrement
        Next i
        '==> Boucle sur le tableau des prestations CCAM
        For i = 1 To wmaxLignCCAM
            saisiefse(indc).ald = saisiefse(indc).wald
            saisiefse(indc).lieuexec = saisiefse(indc).wlieuexec
            ' New lines need a free invoice slot (first empty presta_Renamed from 1 to 201) and a
            ' free entry slot (first zero prestfac from 0 to 201). If either table is full, a
            ' message is shown and the sub exits, so lines already stored stay stored while
            ' forcings and frequencies are skipped.
            If i > wmaxLignCCAM_origine Then
                '==> Determiner le numero de prestation dans lequel il faut stocker
                '    le code acte et les données
                k = 1

                Do
                    If facfse.prest(k).presta_Renamed = "" Then Exit Do
                    k = k + 1
                Loop While k <= 201
                If k > 201 Then
                    MsgBox("DET_StockageTravail : Impossible de trouver une place dans le tableau des prestations pour l'acte " & facfse.wprestCCAM(i).wacteCCAM, MsgBoxStyle.Critical, "TransCAM")
                    Exit Sub
                End If
                facfse.wprestCCAM(i).wnoprestfac = k

                '==> Determiner le numero de prestation dans lequel il faut stocker dans
                '    le code acte et les données
                j = 0
                Do
                    If saisiefse(indc).prestfac(j) = 0 Then Exit Do
                    j = j + 1
                Loop While j <= 201
                If j > 201 Then
                    MsgBox("DET_StockageTravail : Impossible de trouver une place dans le tableau de saisie pour l'acte " & facfse.wprestCCAM(i).wacteCCAM, MsgBoxStyle.Critical, "TransCAM")
                    Exit Sub
                End If
                '==> Stocker dans saisipresta
                NDecSP1 = NDecSP1 + 1
                ReDim Preserve DecSP1(NDecSP1)
                DecSP1(NDecSP1).acte = facfse.wprestCCAM(i).wacteCCAM
                DecSP1(NDecSP1).acte_equiv = ""
                DecSP1(NDecSP1).coef = "1"
                DecSP1(NDecSP1).complement_prest = ""
                ' pos is the 1-based start of this act in prestasaisie once it is appended. For
                ' example, with "ABCD123" (length 7) the "+" lands at 8, so pos is 9; with an
                ' empty string the act starts at 1.
                If Len(saisiefse(indc).prestasaisie) = 0 Then
                    DecSP1(NDecSP1).pos = 1
                Else
                    DecSP1(NDecSP1).pos = Len(saisiefse(indc).prestasaisie) + 2
                End If
                DecSP1(NDecSP1).prix_acte = 0
                DecSP1(NDecSP1).qte = "1"
                DecSP1(NDecSP1).qualif_depense = ""

                '==> Stocker dans saisiefse
                saisiefse(indc).prestfac(j) = k
                If Len(saisiefse(indc).prestasaisie) = 0 Then
                    saisiefse(indc).prestasaisie = facfse.wprestCCAM(i).wacteCCAM
                Else
                    saisiefse(indc).prestasaisie = saisiefse(indc).prestasaisie & "+" & facfse.wprestCCAM(i).wacteCCAM
                End If

                '==> Stocker quantité, coefficient et diviseur
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).quantite = 1
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).coefficient = 1
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).diviseur = 1

            End If
            If utilisationSTS = True Then
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembcomp = 0
            End If
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).prestaCCAM = True
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).presta_Renamed = facfse.wprestCCAM(i).wacteCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).qualifdep = facfse.wprestCCAM(i).wqualifdep
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).complementp = facfse.wprestCCAM(i).wcomplementp
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).montantpaye = facfse.wprestCCAM(i).wmontantpaye
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rmo = facfse.wprestCCAM(i).wrmo
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).codjustifCCAM = facfse.wprestCCAM(i).wcodjustifccam
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).ep = facfse.wprestCCAM(i).wep
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).datep = facfse.wprestCCAM(i).wdatep
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).detaildent = facfse.wprestCCAM(i).wdetaildent
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).activiteCCAM = facfse.wprestCCAM(i).wactiviteCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).associationCCAM = facfse.wprestCCAM(i).wassociationCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).DonneesCCAM = facfse.wprestCCAM(i).wDonneesCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).extensionCCAM = facfse.wprestCCAM(i).wextensionCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).modCCAM = facfse.wprestCCAM(i).wmodCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).phasetraitementCCAM = facfse.wprestCCAM(i).wphasetraitementCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).regroupementCCAM = Trim(facfse.wprestCCAM(i).wregroupementCCAM)
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).remboursementexceptionnelCCAM = facfse.wprestCCAM(i).wremboursementexceptionnelCCAM
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).supplementchargeCCAM = facfse.wprestCCAM(i).wsupplementchargeCCAM

            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).detaildent = facfse.wprestCCAM(i).wdetaildent

            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).montantpersonnelpresta = facfse.wprestCCAM(i).wmontantpersonnelpresta
            ' Entries 0 to 5 of the forced-data flags are copied; flag 3 below keeps the typed
            ' unit price and flag 4 keeps the typed AMO refund.
            For m = 0 To 5
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).donneeforcee(m) = facfse.wprestCCAM(i).wdonneeforcee(m)
            Next m

            ' The forcing list is emptied for every CCAM line, so the loop after this one rebuilds
            ' it from the current forcing table only.
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).nbforcageCCAM = 0
            ReDim facfse.prest(facfse.wprestCCAM(i).wnoprestfac).forcageCCAM(0)

            'Montant unitaire
            If facfse.wprestCCAM(i).wdonneeforcee(3) = True Then
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).prixunitaire = facfse.wprestCCAM(i).wprixunitaire
            End If
            'Base de remboursement
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).baseremb = facfse.wprestCCAM(i).wbaseremb
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).baserembhorsforfait = facfse.wprestCCAM(i).wbaserembhorsforfait
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).baserembthAMO = facfse.wprestCCAM(i).wbaserembthAMO
            facfse.prest(facfse.wprestCCAM(i).wnoprestfac).tauxremb = facfse.wprestCCAM(i).wtauxremb
            ' Without a forced value the refund is round(round(base) × rate / 100), for example
            ' base 30 at rate 70 gives 21.
            If facfse.prest(facfse.wprestCCAM(i).wnoprestfac).donneeforcee(4) = False Then
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembamo = arrondi1((arrondi1(facfse.prest(facfse.wprestCCAM(i).wnoprestfac).baseremb) * facfse.prest(facfse.wprestCCAM(i).wnoprestfac).tauxremb) / 100)
            Else
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembamo = facfse.wprestCCAM(i).wrembamoforce
            End If
            ' When the rate exceeds 100, the refund is capped at the amount paid.
            If facfse.prest(facfse.wprestCCAM(i).wnoprestfac).tauxremb > 100 And facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembamo > facfse.prest(facfse.wprestCCAM(i).wnoprestfac).montantpaye Then
                facfse.prest(facfse.wprestCCAM(i).wnoprestfac).rembamo = facfse.prest(facfse.wprestCCAM(i).wnoprestfac).montantpaye
            End If
        Next i

        '==> Forcages CCAM
        Dim Wkcpt As Integer
        ' Each forcing entry names a work line and a control; if that control is marked Force, its
        ' Regle is appended to the invoice slot of that line. The list is 1-based, with element 0
        ' left unused after the ReDim above.
        For Wkcpt = 1 To nForcages
            If facfse.wprestCCAM(tForcages_Renamed(Wkcpt).Wligne).tControles_Renamed(tForcages_Renamed(Wkcpt).controle).Force Then
                p = facfse.wprestCCAM(tForcages_Renamed(Wkcpt).Wligne).wnoprestfac
                facfse.prest(p).nbforcageCCAM = facfse.prest(p).nbforcageCCAM + 1
                ReDim Preserve facfse.prest(p).forcageCCAM(facfse.prest(p).nbforcageCCAM)
                facfse.prest(p).forcageCCAM(facfse.prest(p).nbforcageCCAM) = facfse.wprestCCAM(tForcages_Renamed(Wkcpt).Wligne).tControles_Renamed(tForcages_Renamed(Wkcpt).controle).Regle
            End If
        Next


        '==> Boucle de récupération des montants personnels pour stockage dans VBLGENDroit
        For i = 1 To wmaxLignCCAM
            CCAMmod.CCAM_AugmenterFrequenceActe(CCAM_db,
                                                identtableprat,
                                                facfse.wprestCCAM(i).wacteCCAM,
                                                facfse.wprestCCAM(i).wmontantpersonnelpresta,
                                                facfse.wprestCCAM(i).wactiviteCCAM,
                                                facfse.wprestCCAM(i).wphasetraitementCCAM)
        Next i

    End Sub
    ''' <summary>
    ''' Reads a fixed-position text file and lists in CCAMhorscab the acts whose code starts with
    ''' codea and whose label contains libellea, skipping codes that CCAM_ActeExiste reports for
    ''' today. The lines that follow a listed act fill the later columns. The list is cleared first,
    ''' and the file always uses file number 1.
    ''' </summary>
    Sub lecturefichier(ByRef fichier As Object, ByRef codea As Object, ByRef libellea As Object)
        Dim nblignes, nbactes As Integer
        Dim trouve As Boolean
        Dim datefin As String
        Dim ligne As String = ""
        Dim item As ListViewItem = Nothing
        datefin = ""
        Dim position As Integer = 1
        ' Both filters are upper-cased because the label is upper-cased before the search; an
        ' empty codea or libellea matches every act.
        codea = UCase(codea)
        libellea = UCase(libellea)
        CCAMhorscab.ListView1.Items.Clear()
        FileOpen(1, fichier, OpenMode.Input)
        Do While Not EOF(1)
            ' Checked once per line, so setting actccamarret from the form stops the scan at the
            ' next line and closes the file.
            If CCAMhorscab.actccamarret Then
                FileClose(1)
                Exit Sub
            End If
            position = position + 129
            ligne = LineInput(1)
            ' A line starting with 1010101 opens a new act: code at characters 8 to 14 and label
            ' at 21 to 70. trouve is reset so that following detail lines attach only to an act
            ' that was added.
            If Mid(ligne, 1, 7) = "1010101" Then
                nblignes = nblignes + 1
                trouve = False
                CCAMhorscab.Label1.Text = "Au code " & Mid(ligne, 8, 7) & " " & VB6.Format(nbactes, "#####0") & "/" & VB6.Format(nblignes, "#####0") & " lignes"
                If Left(Mid(ligne, 8, 7), Len(codea)) = codea Then
                    If InStr(1, UCase(Mid(ligne, 21, 50)), libellea) <> 0 Then
                        If Not CCAMmod.CCAM_ActeExiste(Now, Mid(ligne, 8, 7)) Then
                            trouve = True
                            nbactes = nbactes + 1
                            item = CCAMhorscab.ListView1.Items.Add("")
                            item.Text = Mid(ligne, 8, 7)
                            If item.SubItems.Count > 1 Then
                                item.SubItems(1).Text = Trim(Mid(ligne, 21, 50))
                            Else
                                item.SubItems.Insert(1, New ListViewSubItem(Nothing, Trim(Mid(ligne, 21, 50))))
                            End If
                            datefin = ""
                        Else
                            trouve = False
                        End If
                    Else
                        If Left(Mid(ligne, 8, 7), Len(codea)) > codea Then
                            FileClose(1)
                            Exit Sub
                        End If
                        trouve = False
                    End If
                End If
            End If
            ' item always refers to the last row added, and trouve guards every use of it.
            If trouve Then
                If Mid(ligne, 1, 7) = "2100101" Then
                    If datefin = "" Then
                        ' Characters 8 to 15 are read as year, month and day and rebuilt as
                        ' day/month/year, for example "20201231" gives "31/12/2020". Only the
                        ' first such date earlier than now fills column 2, with characters 64 to
                        ' 66.
                        If DateDiff(DateInterval.Day, Now, CDate(Mid(ligne, 14, 2) & "/" & Mid(ligne, 12, 2) & "/" & Mid(ligne, 8, 4))) < 0 Then
                            datefin = Mid(ligne, 14, 2) & "/" & Mid(ligne, 12, 2) & "/" & Mid(ligne, 8, 4)
                            If item.SubItems.Count > 2 Then
                                item.SubItems(2).Text = Mid(ligne, 64, 3)
                            Else
                                item.SubItems.Insert(2, New ListViewSubItem(Nothing, Mid(ligne, 64, 3)))
                            End If
                        End If
                    End If
                End If
                ' The amount is four digits at 44 to 47 plus two decimals at 48 to 49. The comma
                ' form is tried first, then the dot form, so whichever the current culture parses
                ' is used. For example "0012" and "50" show as 12.50 in the culture's format.
                If Mid(ligne, 1, 7) = "3100101" Then
                    If IsNumeric(Mid(ligne, 44, 4) & "," & Mid(ligne, 48, 2)) Then
                        If item.SubItems.Count > 3 Then
                            If item.SubItems(3).Text = "" Then
                                item.SubItems(3).Text = VB6.Format(CDbl(Mid(ligne, 44, 4) & "," & Mid(ligne, 48, 2)), "#####0.00")
                            End If
                        Else
                            item.SubItems.Insert(3, New ListViewSubItem(Nothing, VB6.Format(CDbl(Mid(ligne, 44, 4) & "," & Mid(ligne, 48, 2)), "#####0.00")))
                        End If
                    Else
                        ' The dot form overwrites column 3, while the comma form above fills it
                        ' only when it is still empty.
                        If IsNumeric(Mid(ligne, 44, 4) & "." & Mid(ligne, 48, 2)) Then
                            If item.SubItems.Count > 3 Then
                                item.SubItems(3).Text = VB6.Format(CDbl(Mid(ligne, 44, 4) & "." & Mid(ligne, 48, 2)), "#####0.00")
                            Else
                                item.SubItems.Insert(3, New ListViewSubItem(Nothing, VB6.Format(CDbl(Mid(ligne, 44, 4) & "." & Mid(ligne, 48, 2)), "#####0.00")))
                            End If
                        End If
                    End If
                End If
            End If
            ' Lets the form repaint the progress label and handle events between lines, including
            ' any that set actccamarret.
            Application.DoEvents()
        Loop
        FileClose(1)
    End Sub

End Module
