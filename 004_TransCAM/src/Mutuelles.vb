' Works out how the complementary part of the invoice held in facfse is handled. It picks the
' contract and its convention row from the mutuelles4, mutregroup and mutcorresp tables, derives
' the routing, host, domain, STS code and treatment indicator, and computes complementary
' reimbursement amounts. voircompmutuelle140 drives the form checkboxes and, when the card gives
' no usable rights, takes a contract from an XML invoice, the patient table or a manual dialog.
' recherche_OC passes the search to recherche_OC_unique for routing "RO" or to
' recherche_OC_separee otherwise; these set modegestion to 1 or 2, and traiteindictrt later
' branches on that value. rembcomp reads rates through voirtauxmut and caps the result through
' voirlimite, while state is shared through module fields such as enrmut, widentct, wcontratcompm
' and the choixconvention result fields.
Option Compare Text
Option Explicit On
Option Strict Off

Imports TransCAM.donnpatient
Imports TransCAM.declare32
Imports TransCAM.accesbd32
Imports TransCAM.donfds
Imports TransCAM.ssvfse

''' <summary>
''' Option Compare Text above makes every =, &lt;&gt;, Select Case and Mid character test on strings
''' in this module case-insensitive, including compinterro's matching and checks such as typeaccord
''' = "H" or typeconvention = "RO".
''' </summary>
Module Mutuelles
    ''' <summary>
    ''' Contract number shared with the frmcompmanuel dialog: voircompmutuelle140 fills it before
    ''' ShowDialog and reads it back afterwards, and an empty value at that point switches the
    ''' complementary part off.
    ''' </summary>
    Public wcontratcompm As String
    ''' <summary>
    ''' Current complementary contract; voircompmutuelle140 sets its nocontrat from the AME case,
    ''' the XML invoice or the manual dialog, and later steps read it from here.
    ''' </summary>
    Public enrmut As contratmutuelle
    ''' <summary>
    ''' A contract number and its typecontrat, plus pairs made of a Short field prefixed st and a
    ''' Single field; in this module liremutuelle zeroes the pairs and only typecontrat is ever
    ''' filled from the database.
    ''' </summary>
    Public Structure contratmutuelle
        Dim stmalpres As Short
        Dim malpres As Single
        Dim stnrpres As Short
        Dim nrres As Single
        Dim stortpres As Short
        Dim ortpres As Single
        Dim stphpres As Short
        Dim phres As Single
        Dim nocontrat As String
        Dim typecontrat As Short
    End Structure
    Public choixACS As Boolean
    Public ACStypechoix As Short
    ''' <summary>
    ''' Values come in blocks of ten per letter, each _TOPM member one below its plain member (1/2,
    ''' 11/12, 21/22), with 0 for no choice.
    ''' </summary>
    Public Enum ACStypechoixenum
        ACS_aucun_choix = 0
        ACS_A_TOPM = 1
        ACS_A = 2
        ACS_B_TOPM = 11
        ACS_B = 12
        ACS_C_TOPM = 21
        ACS_C = 22

    End Enum
    ''' <summary>
    ''' choixcmucaisse, choixcmuautre and choixcmureferencee, together with cmuenvoidirect, are read
    ''' by traiteindictrt, where they force the treatment indicator "62".
    ''' </summary>
    Public choixcmucaisse As Boolean
    Public choixcmureferencee As Boolean
    Public choixcmuautre As Boolean
    Public choixcmusortant As Boolean
    Public nocmuautre As String
    Public cmuenvoidirect As Boolean
    Public cmuabandon As Boolean
    ''' <summary>
    ''' windicechoixcomp and wcontchoixcomp are cleared before the choixconvention list is filled
    ''' and read back after it: the chosen convention numero (0 for none) and its contract number.
    ''' </summary>
    Public windicechoixcomp As Integer
    ''' <summary>
    ''' Convention numero found by recherche_OC, left at 0 when the AME lookup finds no row;
    ''' voircompmutuelle140 treats 0 as a reason to ask for a contract.
    ''' </summary>
    Public widentct As Integer
    Public wcontchoixcomp As String

    ''' <summary>
    ''' Doubles every single quote so the value can sit inside a '...' SQL literal; a Nothing value
    ''' gives an empty string through the concatenation with "".
    ''' </summary>
    Private Function quotesql(ByVal valeur As Object) As String
        Dim texte As String = valeur & ""
        Return texte.Replace("'", "''")
    End Function

    ''' <summary>
    ''' False gives 0 and True gives 1; the argument is untyped, so the Not test relies on Option
    ''' Strict Off.
    ''' </summary>
    Function zerosifaut(ByRef entree) As Short
        If Not entree Then
            zerosifaut = 0
        Else
            zerosifaut = 1
        End If
    End Function
    ''' <summary>
    ''' Returns the two-character treatment indicator for the complementary part. It first reads the
    ''' card's indicator for the beneficiary, then chooses by modegestion. Under mode 1 it gives
    ''' "62" for CMU cases, and otherwise the card or typed value with "01" as default. Under other
    ''' modes it uses the attestation rules or the card value. presencevitale, beneficiairevitale
    ''' and modegestion must describe the same card read that filled VITALE.
    ''' </summary>
    Function traiteindictrt(ByRef modegestion As Integer, ByRef presencevitale As Boolean, ByRef beneficiairevitale As Integer, ByRef presenceattestation As Integer, ByRef valeursaisie As String, ByRef usageattestation, ByRef tphtp) As String

        Dim wtrtvitale As String
        traiteindictrt = ""
        wtrtvitale = ""
        ' With a card, the complementary rights index uses the AMC reference date when modegestion
        ' is 2 and the AMO date otherwise; windcomp of 0 or less means no index and leaves
        ' wtrtvitale empty.
        If presencevitale Then
            If modegestion = 2 Then

                windcomp = inddroitscomp140(beneficiairevitale, VITALE.benef(beneficiairevitale).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC)
            Else
                windcomp = inddroitscomp140(beneficiairevitale, VITALE.benef(beneficiairevitale).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMO)
            End If
            If windcomp > 0 Then

                If VITALE.cbenef(beneficiairevitale).nbmutuelle > 0 Then
                    wtrtvitale = VITALE.cbenef(beneficiairevitale).mutuelle(windcomp).Fields(VITALE_MUT_INDICTRT)
                End If
                ' Checked after the mutuelle entry, so the first donneescomp entry's indicator
                ' wins when both exist.
                If VITALE.cbenef(beneficiairevitale).nbdonneescomp > 0 Then
                    wtrtvitale = VITALE.cbenef(beneficiairevitale).donneescomp(1).Fields(VITALE_COMPL_INDICTRT)
                End If
            End If
        End If
        ' modegestion 1: a CMU case gives "62"; otherwise the card's indicator, or without a card
        ' the typed value, with "01" whenever the chosen value is blank.
        If modegestion = 1 Then
            If presencevitale Then
                If (Not (facfse.ident.topcmu = 0)) Or choixcmucaisse Or choixcmuautre Or choixcmureferencee And cmuenvoidirect = True Then
                    traiteindictrt = "62"

                Else
                    If Trim(wtrtvitale) = "" Then
                        traiteindictrt = "01"
                    Else
                        traiteindictrt = wtrtvitale
                    End If
                End If
            Else
                If choixcmucaisse Or choixcmuautre Or choixcmureferencee And cmuenvoidirect = True Then
                    traiteindictrt = "62"

                Else
                    If modegestion = 1 And Trim(facfse.ident.cc.contrat) = NO_CONTRAT_AME And
                       Formsoin.CASAME.CheckState <> CheckState.Checked Then
                        traiteindictrt = "02"
                        traiteindictrt = "01"

                    Else
                        If Trim(valeursaisie) = "" Then
                            traiteindictrt = "01"
                        Else
                            traiteindictrt = valeursaisie
                        End If
                    End If
                End If
            End If
        Else
            ' Any other modegestion: with an attestation, or piecejustif "0", usageattestation "0"
            ' takes the typed value ("00" when blank) and any other usage gives "32".
            If presenceattestation <> 0 Or facfse.ident.cc.piecejustif = "0" Then
                If usageattestation = "0" Then
                    If Trim(valeursaisie) = "" Then
                        traiteindictrt = "00"
                    Else
                        traiteindictrt = valeursaisie
                    End If
                Else
                    traiteindictrt = "32"
                End If

            Else
                ' No attestation: the card's indicator, else the text typed in choixbenvit when
                ' its Command4 tag holds True; otherwise the result stays empty.
                If Trim(wtrtvitale) <> "" Then
                    traiteindictrt = wtrtvitale
                Else
                    If CType(choixbenvit.Command4.Tag, Boolean) = True Then traiteindictrt = choixbenvit.Text5.Text
                End If
            End If
        End If
        ' An empty result is still returned; only modegestion 2 warns the user about it.
        If traiteindictrt = "" Then
            If modegestion = 2 Then
                MsgBox("Indicateur de traitement non renseigné")
            End If
        End If
    End Function

    ''' <summary>
    ''' Chooses the STS routing code into retour from the card value, the typed attestation value
    ''' and the convention value, with traitement selecting the rule set. The return value defaults
    ''' to 0. It becomes -1 on the paths that keep a code differing from the convention, or that
    ''' refuse one under modegestion 2. retour is cleared first, so a path that exits without
    ''' setting it yields an empty code.
    ''' </summary>
    Function traiteaiguillagests(traitement As Short, presenceenvitale As Boolean, presenceattestation As Boolean, presenceconvention As Short, valeurvitale As String, valeursaisie As String, valeurconvention As String, usageatt As Integer, ByRef retour As String, ByRef wrsmut As Object) As Short
        retour = ""
        ' Each case first returns the convention value when the typed value or the card value
        ' already matches it, so the later branches only see disagreeing codes.
        Select Case traitement
            Case 1, 2
                If presenceattestation And presenceconvention <> 0 Then
                    If valeursaisie = valeurconvention Then
                        retour = valeurconvention
                        Exit Function
                    End If
                End If
                If presenceenvitale And presenceconvention <> 0 Or Trim(valeurvitale) = "" Then
                    If valeurvitale = valeurconvention Then
                        retour = valeurconvention
                        Exit Function
                    End If
                End If
                ' Card and convention present, no attestation: the card value is kept as is even
                ' though it differs.
                If presenceenvitale And presenceconvention <> 0 And presenceattestation = 0 Then
                    retour = valeurvitale
                    Exit Function
                End If
                ' With an attestation and a convention, usageatt 0 keeps the typed value and flags
                ' -1, while usageatt 1 takes the convention; other usageatt values fall through to
                ' the final convention fallback.
                If presenceattestation And presenceconvention <> 0 Then
                    If usageatt = 0 Then
                        retour = valeursaisie
                        traiteaiguillagests = -1
                        Exit Function
                    End If
                    If usageatt = 1 Then
                        retour = valeurconvention
                        Exit Function
                    End If
                End If
                ' Attestation without convention: only the typed value is available, so it is
                ' returned and flagged -1.
                If presenceattestation And presenceconvention = 0 Then
                    retour = valeursaisie
                    traiteaiguillagests = -1
                    Exit Function
                End If
                ' Last resort: the convention value when a convention exists, else retour stays
                ' empty and 0 is returned.
                If presenceconvention <> 0 Then
                    retour = valeurconvention
                End If
            ' Case 3 also treats an empty card value as agreeing with the convention, and its
            ' warnings about DRE depend on the convention row's activationsts not being "N".
            Case 3
                If presenceattestation And presenceconvention <> 0 Then
                    If valeursaisie = valeurconvention Then
                        retour = valeurconvention
                        Exit Function
                    End If
                End If
                If presenceenvitale And presenceconvention <> 0 Then
                    If valeurvitale = valeurconvention Or Trim(valeurvitale) = "" Then
                        retour = valeurconvention
                        Exit Function
                    End If
                End If
                ' A differing card code without attestation is not used: retour stays empty and 0
                ' is returned, after a warning under modegestion 2 when activationsts is not "N".
                If presenceenvitale And presenceconvention <> 0 And presenceattestation = 0 Then
                    If valeurvitale = "" Then
                        retour = valeurvitale
                        Exit Function
                    End If
                    If facfse.ident.cc.modegestion = 2 And videsinull(wrsmut.fields("activationsts")) <> "N" Then
                        MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & "Vous ne pourrez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                    End If
                    Exit Function
                End If
                ' Differing typed code with a convention: usageatt 0 keeps it (warning and -1 only
                ' under modegestion 2), usageatt 1 takes the convention and says so; the whole
                ' branch is skipped when activationsts is "N".
                If presenceattestation And valeursaisie <> "" And presenceconvention <> 0 And videsinull(wrsmut.fields("activationsts")) <> "N" Then
                    If usageatt = 0 Then
                        retour = valeursaisie
                        If facfse.ident.cc.modegestion = 2 Then
                            MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & "Vous ne pourrez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                            traiteaiguillagests = -1
                        End If
                        Exit Function
                    End If
                    If usageatt = 1 Then
                        retour = valeurconvention
                        MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & "Le code de la convention sera utilisé" & Chr(10) & Chr(13) & "ou bien mettre éventuellement à jour la table des conventions")
                        Exit Function
                    End If
                End If
                ' Typed code with no convention: kept, with a warning and -1 whatever modegestion
                ' is.
                If presenceattestation And presenceconvention = 0 And valeursaisie <> "" Then
                    retour = valeursaisie
                    MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & "Vous ne pourrez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                    traiteaiguillagests = -1
                    Exit Function
                End If
                If presenceconvention <> 0 Then
                    retour = valeurconvention
                End If
            ' Case 4 follows case 3 but never reads activationsts. Under modegestion 2, a
            ' differing card code without attestation returns -1 with an empty retour. Under other
            ' modes that case falls through and ends on the convention value.
            Case 4
                If presenceattestation And presenceconvention <> 0 Then
                    If valeursaisie = valeurconvention Then
                        retour = valeurconvention
                        Exit Function
                    End If
                End If
                If presenceenvitale And presenceconvention <> 0 Then
                    If valeurvitale = valeurconvention Or Trim(valeurvitale) = "" Then
                        retour = valeurconvention
                        Exit Function
                    End If
                End If
                If presenceenvitale And presenceconvention <> 0 And Not presenceattestation Then
                    If valeurvitale = "" Then
                        retour = valeurvitale
                        Exit Function
                    End If
                    If facfse.ident.cc.modegestion = 2 Then
                        MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & "Vous ne pouvez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                        traiteaiguillagests = -1
                        Exit Function
                    End If
                End If
                If presenceattestation And Trim(valeursaisie) <> "" And presenceconvention <> 0 Then
                    If usageatt = 0 Then
                        retour = valeursaisie
                        If facfse.ident.cc.modegestion = 2 Then
                            MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & "Vous ne pouvez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                            traiteaiguillagests = -1
                        End If
                        Exit Function
                    End If
                    If usageatt = 1 Then
                        retour = valeurconvention
                        MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & "Le code de la convention sera utilisé ou bien mettre éventuellement à jour la table des conventions")
                        Exit Function
                    End If
                End If
                If presenceattestation And presenceconvention = 0 And valeursaisie <> "" Then
                    retour = valeursaisie
                    MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & "Vous ne pouvez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                    traiteaiguillagests = -1
                    Exit Function
                End If
                If presenceconvention <> 0 Then
                    retour = valeurconvention
                End If
        End Select
    End Function

    ''' <summary>
    ''' Returns the routing code for a convention row: "RO" when typeconvention is RO, else the
    ''' caller's Routage or the row's trimmed Routage. traitehote and traitedomaine repeat the same
    ''' typeaccord and attestation tests, so routing, host and domain all come from the caller's
    ''' values or all from the row, apart from the RO case handled only here.
    ''' </summary>
    Function traiteroutage(ByRef ws As DAO.Recordset, Routage, echote, ecdomaine As String, attestation As Integer) As String
        If videsinull(ws.Fields!typeconvention) = "RO" Then
            traiteroutage = "RO"
        Else
            ' For any accord other than "H" the row's Routage is always used.
            If videsinull(ws.Fields!typeaccord) = "H" Then
                If attestation = 1 Then
                    If videsinull(ws.Fields!attestationpapier) = "1" Then
                        traiteroutage = Trim(videsinull(ws.Fields!Routage))
                    Else
                        ' The caller's value is used only when Routage, echote and ecdomaine are
                        ' all set. Example: accord "H", attestation 1, attestationpapier "0",
                        ' Routage "X" with host and domain given returns "X"; with echote empty it
                        ' returns the row's Routage.
                        If ecdomaine = "" Or echote = "" Or Routage = "" Then
                            traiteroutage = Trim(videsinull(ws.Fields!Routage))
                        Else
                            traiteroutage = Routage
                        End If
                    End If

                Else
                    If ecdomaine = "" Or echote = "" Or Routage = "" Then
                        traiteroutage = Trim(videsinull(ws.Fields!Routage))
                    Else
                        traiteroutage = Routage
                    End If
                End If
            Else
                traiteroutage = Trim(videsinull(ws.Fields!Routage))
            End If
        End If
    End Function

    ''' <summary>
    ''' Host counterpart of traiteroutage: the caller's echote only for an "H" accord with all three
    ''' caller values set and no paper attestation (attestation 1 with attestationpapier "1"), else
    ''' the row's trimmed hote.
    ''' </summary>
    Function traitehote(ws As DAO.Recordset, Routage As String, echote As String, ecdomaine As String, attestation As Short) As String
        If videsinull(ws.Fields!typeaccord) = "H" Then
            If attestation = 1 Then
                If videsinull(ws.Fields!attestationpapier) = "1" Then
                    Return (Trim(videsinull(ws.Fields!hote)))
                End If
                If ecdomaine = "" Or echote = "" Or Routage = "" Then
                    Return (Trim(videsinull(ws.Fields!hote)))
                End If
                Return echote
            Else
                If ecdomaine = "" Or echote = "" Or Routage = "" Then
                    Return (Trim(videsinull(ws.Fields!hote)))
                End If
                Return echote
            End If
        Else
            Return (Trim(videsinull(ws.Fields!hote)))
        End If
    End Function

    ''' <summary>
    ''' Domain counterpart of traitehote, returning ecdomaine or the row's trimmed domaine; in the
    ''' attestation 1 branches carriage returns are also removed from the row value.
    ''' </summary>
    Function traitedomaine(ByRef ws, ByRef Routage, ByRef echote, ByRef ecdomaine, ByRef attestation) As String
        If videsinull(ws.fields!typeaccord) = "H" Then
            If attestation = 1 Then
                If videsinull(ws.fields!attestationpapier) = "1" Then
                    traitedomaine = Trim(videsinull(ws.fields!domaine))
                    traitedomaine = traitedomaine.Replace(Chr(13), "")
                Else
                    If ecdomaine = "" Or echote = "" Or Routage = "" Then
                        traitedomaine = Trim(videsinull(ws.fields!domaine))
                        traitedomaine = traitedomaine.Replace(Chr(13), "")
                    Else
                        traitedomaine = ecdomaine

                    End If
                End If
            Else
                If ecdomaine = "" Or echote = "" Or Routage = "" Then
                    traitedomaine = Trim(videsinull(ws.fields!domaine))
                Else
                    traitedomaine = ecdomaine

                End If
            End If
        Else
            traitedomaine = Trim(videsinull(ws.fields!domaine))
        End If
    End Function

    ''' <summary>
    ''' Applies the contract's forfait rule (typepresta "F") to a theoretical total: cap by
    ''' limforfait, subtract the franchise, floor at 0, then zero anything under the seuil. Without
    ''' an F row the theoretical amount is returned unchanged.
    ''' </summary>
    Function totalrembcomp(contrat As contratmutuelle, montanttotaltheorique As Double, montanttotaldepense As Double, montanttotalAO As Double) As Double

        Dim ls1 As String
        Dim dynsoc As DAO.Recordset
        Dim wtotremb As Double
        wtotremb = montanttotaltheorique
        ls1 = "select * from mutuelles4 where numcontrat='" & quotesql(contrat.nocontrat) & "' and typepresta='F' "
        dynsoc = bdd.OpenRecordset(ls1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If Not (dynsoc.EOF And dynsoc.BOF) Then
            dynsoc.MoveFirst()


            ' A limforfait of 0 means no cap. Example: theoretical 100, limforfait 80, franchise
            ' 10, seuil 5 gives 80, then 70, which is kept because 70 is not below 5.
            If Not (zerorsinull(dynsoc.Fields!limforfait) = 0) And
                zerorsinull(dynsoc.Fields!limforfait) < wtotremb Then
                wtotremb = zerorsinull(dynsoc.Fields!limforfait)
            End If

            wtotremb = wtotremb - zerorsinull(dynsoc.Fields!franchise)
            If wtotremb < 0 Then wtotremb = 0
            ' An amount under the threshold is dropped to 0 rather than paid partially.
            If wtotremb < zerorsinull(dynsoc.Fields!seuil) Then wtotremb = 0
        End If
        dynsoc.Close()
        dynsoc = Nothing
        Return (wtotremb)
    End Function

    ''' <summary>
    ''' Computes the reimbursement ceiling into limiremb (ByRef); rembcomp uses only that output.
    ''' stratlimi selects the formula, mostly built on the invoice amount, the base and the rate.
    ''' Example for strategy 0: montfactu 50, base 30, rate 70 gives 30 × 70 / 100 = 21, so limiremb
    ''' = 50 − arrondi1(21). A stratlimi outside 0–7 leaves limiremb as passed in.
    ''' </summary>
    Function voirlimite(ByRef montfactu, ByRef lbaseremb, ByRef ltauxremb, ByRef lcoef, ByRef lqte, ByRef stratlimi, ByRef tauxlimite, ByRef limfix1, ByRef limfix2, ByRef limiremb) As Short
        Select Case stratlimi
            Case 0
                limiremb = montfactu - arrondi1(lbaseremb * ltauxremb / 100)
            Case 1
                ' tauxlimite percent of the invoice, minus arrondi1(base × rate / 100).
                limiremb = tauxlimite * montfactu / 100 - arrondi1(lbaseremb * ltauxremb / 100)
            Case 2
                limiremb = tauxlimite / 100 * arrondi1(lbaseremb)
            Case 3
                limiremb = limfix1
            Case 4
                limiremb = tauxlimite / 100 * (lbaseremb * ltauxremb / 100)
            Case 5
                limiremb = tauxlimite / 100 * (lbaseremb * ltauxremb / 100) + limfix2
            Case 6
                ' Unlike strategies 4 and 5, tauxlimite is used here as a plain factor, not
                ' divided by 100.
                limiremb = tauxlimite * (lbaseremb * ltauxremb / 100)
            Case 7
                limiremb = limfix2
        End Select
        ' Negative ceilings, for instance when the compulsory part already exceeds the invoice
        ' under strategy 0, become 0.
        If limiremb < 0 Then limiremb = 0
    End Function

    ''' <summary>
    ''' Resets contmut's rate fields to 0 and, when mutuelles4 has at least one row for its
    ''' nocontrat, takes typecontrat from the first row; an empty contract number gives typecontrat
    ''' 0 without any query.
    ''' </summary>
    Sub liremutuelle(ByRef contmut As contratmutuelle)
        Dim dynsoc As DAO.Recordset
        If contmut.nocontrat = "" Then
            contmut.malpres = 0
            contmut.nrres = 0
            contmut.ortpres = 0
            contmut.phres = 0
            contmut.stmalpres = 0
            contmut.stnrpres = 0
            contmut.typecontrat = 0
            Exit Sub
        End If
        sqlstr = "select * from mutuelles4 where numcontrat='" & quotesql(contmut.nocontrat) & "'"
        dynsoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If dynsoc.EOF And dynsoc.BOF Then
            contmut.malpres = 0
            contmut.nrres = 0
            contmut.ortpres = 0
            contmut.phres = 0
            contmut.stmalpres = 0
            contmut.stnrpres = 0
            contmut.typecontrat = 0
        Else
            contmut.malpres = 0
            contmut.nrres = 0
            contmut.ortpres = 0
            contmut.phres = 0
            contmut.stmalpres = 0
            contmut.stnrpres = 0
            contmut.typecontrat = zerosinull(dynsoc.Fields!typecontrat)
        End If
        dynsoc.Close()
        dynsoc = Nothing

    End Sub

    ''' <summary>
    ''' Looks up the complementary strategy, rate and limits for a contract and writes them to the
    ''' ByRef outputs; callers use only those outputs. tauxsecu 0 reads the stnrpres/nrres columns
    ''' of rows without convent, while any other tauxsecu reads stmalpres/malpres of rows whose
    ''' convent is null or equals situcps(situec).Fields(12). When rows exist but none fits, the
    ''' outputs keep the caller's values.
    ''' </summary>
    Function voirtauxmut(ByRef contp As contratmutuelle, ByRef tauxsecu, ByRef typresta, ByRef presta, ByRef stratmut, ByRef tauxmut, ByRef stratlim, ByRef tauxlim, ByRef lim1, ByRef lim2) As Integer
        Dim dynsoc, dynsoc2 As DAO.Recordset
        Dim ls1, ls2 As String
        Select Case tauxsecu
            Case 0
                ls1 = "select * from mutuelles4 where numcontrat='" & quotesql(contp.nocontrat) & "' and (convent is null)"
                ' The ini option transfertversoct restricts typecontrat to above 89 when set to 1
                ' and below 90 otherwise, so the two settings see disjoint sets of rows.
                If GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then
                    ls1 = ls1 & " and typecontrat>89"
                Else
                    ls1 = ls1 & " and typecontrat<90"
                End If
                ls1 = ls1 & " order by presta desc"
                dynsoc = bdd.OpenRecordset(ls1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If Not (dynsoc.EOF And dynsoc.BOF) Then
                    dynsoc.MoveFirst()
                    Do While Not dynsoc.EOF
                        ' Takes the first row, in descending presta order, whose presta is blank
                        ' or equal to the requested one and whose typepresta matches; EOF after
                        ' the loop means no row fitted.
                        If (videsinull(dynsoc.Fields!presta) = "" Or videsinull(dynsoc.Fields!presta) = presta) And videsinull(dynsoc.Fields!typepresta) = typresta Then Exit Do
                        dynsoc.MoveNext()
                    Loop
                    If Not dynsoc.EOF Then
                        stratmut = zerosinull(dynsoc.Fields!stnrpres)
                        tauxmut = zerorsinull(dynsoc.Fields!nrres)
                        stratlim = zerorsinull(dynsoc.Fields!stratlimit)
                        lim2 = zerorsinull(dynsoc.Fields!limforfait)
                        tauxlim = zerorsinull(dynsoc.Fields!tauxlimit)
                        contp.typecontrat = zerosinull(dynsoc.Fields!typecontrat)
                    End If
                Else
                    ' No candidate row at all: the outputs are zeroed, lim1 excepted.
                    stratmut = 0
                    tauxmut = 0
                    stratlim = 0
                    lim2 = 0
                    tauxlim = 0
                    contp.typecontrat = 0
                End If
                dynsoc.Close()
            Case Else
                ' The SQL also admits rows with null typepresta or presta, but the loop below
                ' keeps only a row whose presta equals the requested one.
                ls1 = "select * from mutuelles4 where numcontrat='" & quotesql(contp.nocontrat) & "' and (convent is null or convent='" & quotesql(situcps(situec).Fields(12)) & "') and (typepresta is null or typePresta='" & quotesql(typresta) & "') and (presta is null or presta='" & quotesql(presta) & "')"
                If GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then
                    ls1 = ls1 & " and typecontrat>89"
                Else
                    ls1 = ls1 & " and typecontrat<90"
                End If
                dynsoc = bdd.OpenRecordset(ls1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If Not (dynsoc.EOF And dynsoc.BOF) Then
                    dynsoc.MoveFirst()
                    Do While Not dynsoc.EOF
                        If videsinull(dynsoc.Fields!presta) = presta Then
                            stratmut = dynsoc.Fields!stmalpres.Value
                            tauxmut = dynsoc.Fields!malpres.Value
                            stratlim = dynsoc.Fields!stratlimit.Value
                            tauxlim = zerosinull(dynsoc.Fields!tauxlimit)
                            lim1 = dynsoc.Fields!limite1.Value
                            lim2 = dynsoc.Fields!limforfait.Value
                            contp.typecontrat = zerosinull(dynsoc.Fields!typecontrat)
                            ' Closed here because Exit Function skips the Close at the end of the
                            ' Select.
                            dynsoc.Close()
                            Exit Function
                        End If
                        dynsoc.MoveNext()
                    Loop
                    ' No exact presta row: fall back to the contract's generic row for this
                    ' typepresta, with null presta and stnrpres 0, using its first row; tauxlim is
                    ' not written on this path.
                    ls2 = "select * from mutuelles4 where numcontrat='" & quotesql(contp.nocontrat) & "' and (convent is null or convent='" & quotesql(situcps(situec).Fields(12)) & "') and (typepresta='" & quotesql(typresta) & "') and (presta is null) and (stnrpres = 0)"
                    dynsoc2 = bdd.OpenRecordset(ls2, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If Not (dynsoc2.EOF And dynsoc2.BOF) Then
                        dynsoc2.MoveFirst()
                        stratmut = zerosinull(dynsoc2.Fields!stmalpres)
                        tauxmut = zerosinull(dynsoc2.Fields!malpres)
                        stratlim = zerosinull(dynsoc2.Fields!stratlimit)
                        lim1 = zerosinull(dynsoc2.Fields!limite1)
                        lim2 = zerosinull(dynsoc2.Fields!limforfait)
                        contp.typecontrat = zerosinull(dynsoc2.Fields!typecontrat)
                    End If
                    dynsoc2.Close()
                End If
                dynsoc.Close()
        End Select
    End Function

    ''' <summary>
    ''' Computes the complementary amount for one act into assucomp (ByRef).
    ''' situcps(situec).Fields(13) values 18, 19 and 36 use typepresta "D" and all others use "M".
    ''' voirtauxmut supplies the strategy, rates and limits, with tauxremb passed as its tauxsecu,
    ''' so a zero tauxremb selects its convent-less lookup. The computed amount is then capped by
    ''' voirlimite.
    ''' </summary>
    Function rembcomp(ByRef contrat As contratmutuelle, ByRef montantfac, ByRef baseremb, ByRef tauxremb, ByRef prestacomp, ByRef coefcomp, ByRef qtecomp, ByRef assucomp) As Short
        Dim lim1, lim2, limiremb As Double
        Dim stratmut, stratlim As Short
        Dim tauxmut, tauxlim As Double
        Dim typresta As String
        Dim remb As Double
        If Val(situcps(situec).Fields(13)) = 18 Or Val(situcps(situec).Fields(13)) = 19 Or Val(situcps(situec).Fields(13)) = 36 Then
            typresta = "D"
        Else
            typresta = "M"
        End If
        voirtauxmut(contrat, tauxremb, typresta, prestacomp, stratmut, tauxmut, stratlim, tauxlim, lim1, lim2)
        ' Strategy 4 with tauxmut 50 and montantfac 40 gives arrondi1(20); 2 applies tauxmut to
        ' the base; 1 and 3 first subtract arrondi1(base × tauxremb / 100) from the invoice or the
        ' base; 0 or an unknown code gives 0.
        Select Case stratmut
            Case 0
                remb = 0
            Case 1
                remb = arrondi1(tauxmut / 100 * montantfac - arrondi1(arrondi1(baseremb) * tauxremb / 100))
            Case 2
                remb = arrondi1(tauxmut / 100 * arrondi1(baseremb))
            Case 3
                remb = arrondi1(tauxmut / 100 * (arrondi1(baseremb) - arrondi1(arrondi1(baseremb) * tauxremb / 100)))
            Case 4
                remb = arrondi1(tauxmut / 100 * montantfac)
        End Select
        voirlimite(montantfac, baseremb, tauxremb, coefcomp, qtecomp, stratlim, tauxlim, lim1, lim2, limiremb)
        ' A non-positive remb pays the forfait lim2; otherwise the lower of remb and the ceiling.
        ' Example: remb 20 with limiremb 15 gives 15, and remb 0 gives lim2.
        If remb <= 0 Then
            assucomp = lim2
        Else
            If remb <= limiremb Then
                assucomp = remb
            Else
                assucomp = limiremb
            End If
        End If
    End Function

    ''' <summary>
    ''' Brings the complementary state of facfse.Ident in line with the form's tpcomp, DRE,
    ''' dressfse, TopM and CMU boxes. It unticks tpcomp when the required rights or tpamo are
    ''' missing. When needed it settles the contract in enrmut, possibly through a dialog. It then
    ''' recomputes rates and totals in a fixed order.
    ''' </summary>
    Public Sub voircompmutuelle140()
        Dim provmoda As Boolean
        Dim datdep As Date
        Dim indrsmut As Integer
        ' No selected beneficiary: the complementary part is switched off and nothing is
        ' recomputed.
        If vbcartevitale.benec = 0 Then
            Formsoin.tpcomp.CheckState = CheckState.Unchecked
            facfse.Ident.tpcomp = "N"
            facfse.Ident.mutuelleforcee = False
            Exit Sub
        End If
        ' None of tpcomp, DRE or dressfse ticked: the complementary state and STS data are reset
        ' and base, rates and totals recomputed, without the voirenregpartiel and chdonfds steps
        ' at the end.
        If Formsoin.tpcomp.CheckState = CheckState.Unchecked And
                Formsoin.DRE.CheckState = CheckState.Unchecked And
                Formsoin.dressfse.CheckState = CheckState.Unchecked Then
            facfse.Ident.mutuelleforcee = False
            facfse.Ident.tpcomp = "N"
            initSTSfds()
            calculbasetauxremb()
            calcultotfds()
            Exit Sub
        End If
        If Not gestiontopm Then
            If Formsoin.tpcomp.CheckState = CheckState.Checked Then
                ' Without gestiontopm, a ticked tpcomp needs card rights "O" or "S" at the AMC
                ' reference date and a ticked tpamo. And binds tighter than Or, so an unticked
                ' tpamo alone unticks tpcomp.
                If voirdroitscomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC) <> "O" And
                    voirdroitscomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_OUVERTURE_DROITS), date_de_reference_AMC) <> "S" Or
                    Formsoin.tpamo.CheckState <> CheckState.Checked Then
                    Formsoin.tpcomp.CheckState = CheckState.Unchecked
                    facfse.Ident.tpcomp = "N"
                    Exit Sub
                End If
            End If
        Else
            ' TopM ticked: only the tpamo requirement applies.
            If Formsoin.TopM.CheckState = CheckState.Checked Then
                If Formsoin.tpcomp.CheckState = CheckState.Checked Then
                    If Formsoin.tpamo.CheckState <> CheckState.Checked Then
                        Formsoin.tpcomp.CheckState = CheckState.Unchecked
                        facfse.Ident.tpcomp = "N"
                        Exit Sub
                    End If
                End If
            Else
                If Formsoin.CMU.CheckState = CheckState.Unchecked Then
                    If Formsoin.tpcomp.CheckState = CheckState.Checked Or Formsoin.DRE.CheckState = CheckState.Checked Or Formsoin.dressfse.CheckState = CheckState.Checked Then
                        ' provmoda is False for a series of acts and True otherwise; any
                        ' rech_date_AMO result other than 1 makes datdep fall back to the AMO
                        ' reference date.
                        If Formsoin.actserie.CheckState = CheckState.Checked Then
                            provmoda = False
                        Else
                            provmoda = True
                        End If
                        indrsmut = rech_date_AMO(date_de_reference_AMO, facfse.Ident.datpres, facfse.Ident.datfse, typps, situcps(situec).Fields(13), provmoda, date_de_reference_AMO, datdep, vbcartevitale.VITALE.assure.Fields(VITALE_CODE_REGIME))
                        If indrsmut <> 1 Then
                            datdep = date_de_reference_AMO
                        End If
                        ' CASAME forces the AME contract before the rights test below.
                        If Formsoin.CASAME.CheckState = CheckState.Checked Then
                            enrmut.nocontrat = NO_CONTRAT_AME
                        End If
                        ' A contract is sought only when the card gives no "O" rights at datdep or
                        ' no convention was found (widentct 0), and only when the case is not
                        ' coordinated ACS, not CMU, not already forced and piecejustif is not "2".
                        If (voirdroitscomp(benec, VITALE.benef(benec).Fields(VITALE_COMPL_OUVERTURE_DROITS), datdep) <> "O" Or widentct = 0) And
                           Not (TPACS.estcontratcompACS(benec) <> "" And facfse.Ident.tpcoordonne) And
                           facfse.Ident.topcmu = 0 And
                           facfse.Ident.mutuelleforcee = False And
                           facfse.Ident.cc.piecejustif <> "2" Then
                            ' An XML invoice's contract wins; a CMU contract there is refused
                            ' unless attcmu is set, and an accepted contract is also written into
                            ' the card's beneficiary record.
                            If encoursxml And facxml.Ident.contratcomp <> "" Then
                                If facxml.Ident.contratcomp = NO_CONTRAT_CMU Or
                                facxml.Ident.contratcomp = NO_CONTRAT_CMU_BIS Then
                                    If facxml.Ident.attcmu Then

                                    Else
                                        MsgBox("Le contrat Indiqué est le contrat CMU" & Chr(10) & Chr(13) & "Indiquer ATTCMU pour indiquer que l'attestation papier CMU a été présentée")
                                        Formsoin.tpcomp.CheckState = CheckState.Unchecked
                                        facfse.Ident.tpcomp = "N"
                                        Exit Sub
                                    End If
                                End If
                                VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = facxml.Ident.contratcomp
                                enrmut.nocontrat = facxml.Ident.contratcomp
                                facfse.Ident.mutuelleforcee = True
                            Else
                                ' Otherwise the dialog is prefilled from enrmut, or from the first
                                ' patient row matching the normalized name and first name patterns
                                ' and the first 8 characters of the card birth date.
                                If enrmut.nocontrat <> "" Then
                                    wcontratcompm = enrmut.nocontrat
                                Else
                                    sqlstr = "select * from patient where nom like '" & trtaccentforlike(normalizenomprenom(VITALE.benef(benec).Fields(VITALE_NOM_PATRO))) & "' and prenom like '" & trtaccentforlike(normalizenomprenom(VITALE.benef(benec).Fields(VITALE_PRENOM))) & "' and datelunaire='" & Left(VITALE.benef(benec).Fields(VITALE_DATE_NAISSANCE), 8) & "'"
                                    db_dyna_patient(sqlstr)
                                    If dyna_patient.EOF And dyna_patient.BOF Then
                                        wcontratcompm = ""
                                    Else
                                        dyna_patient.MoveFirst()
                                        wcontratcompm = videsinull(dyna_patient.Fields!identmutuelle)
                                    End If
                                End If
                                ' Setting the My.Forms default instance to Nothing disposes it, so
                                ' the next call builds a fresh dialog; wcontratcompm is then read
                                ' back as the user's answer.
                                frmcompmanuel.ShowDialog()
                                My.Forms.frmcompmanuel = Nothing
                                ' Empty: cancelled. The CMU numbers are refused with a message.
                                ' Any other number becomes the forced contract.
                                Select Case wcontratcompm
                                    Case ""
                                        Formsoin.tpcomp.CheckState = CheckState.Unchecked
                                        facfse.Ident.tpcomp = "N"
                                        Exit Sub
                                    Case NO_CONTRAT_CMU, NO_CONTRAT_CMU_BIS, NO_CONTRAT_CMU_TER
                                        MsgBox("Le contrat Indiqué est le contrat CMU" & Chr(10) & Chr(13) & "Cochez la case CMU pour indiquer que l'attestation papier CMU a été présentée")
                                        Formsoin.tpcomp.CheckState = CheckState.Unchecked
                                        facfse.Ident.tpcomp = "N"
                                        Exit Sub
                                    Case Else
                                        enrmut.nocontrat = wcontratcompm
                                        facfse.Ident.mutuelleforcee = True
                                End Select
                            End If
                        End If
                    End If
                Else
                    'actions si coché sur AMO seule
                    If Formsoin.tpamo.CheckState <> CheckState.Checked Then
                        Formsoin.tpcomp.CheckState = CheckState.Unchecked
                        facfse.Ident.tpcomp = "N"
                        Exit Sub
                    End If
                End If
            End If
        End If
        ' Final state: ticked tpcomp gives "O"; otherwise "N" with the forced flag and STS data
        ' reset.
        If Formsoin.tpcomp.CheckState = CheckState.Checked Then
            facfse.Ident.tpcomp = "O"
        Else
            facfse.Ident.tpcomp = "N"
            facfse.Ident.mutuelleforcee = False
            initSTSfds()
        End If

        ' Bases and rates are recomputed before the optional re-tarification and before totals, so
        ' calcultotfds works on the updated rates.
        calculbasetauxremb()
        'Pour les cas ou l'on revient dans cette procèdure via génération d'une nouvelle FSE car TOTM 150 (Li Table atos, non seulement en J1K , mais en J0)
        If STS.STS_ErreurRencontree = True And vbcartecps.STSassistanceAuto = True And vbcartecps.utilisationSTS Then
            STS_Tarification(True, STS_DernierMotifAppel, STS_DernierNoPresta, True)
        End If
        calcultotfds()
        voirenregpartiel()
        chdonfds()

    End Sub

    ''' <summary>
    ''' Finds the convention numero for a contract into ident (and widentct on direct hits),
    ''' returning True when one is settled. AME, CMU and coordinated ACS contracts are first looked
    ''' up directly as the contract's row without presta. Other cases, or direct lookups that find
    ''' no row, go to recherche_OC_unique when Routage is "RO" and to recherche_OC_separee
    ''' otherwise, and those set modegestion.
    ''' </summary>
    Function recherche_OC(benef As Integer, dateref As Object, contrat As String, regime As String, caisse As String, centre As String, ByRef Routage As String, ByRef servicemutuelle As String, ByRef complementaireEDI As String, ByRef numOC As String, ByRef ident As Integer, ByRef modegestion As Short) As Boolean
        Dim dynsoc As DAO.Recordset
        ' AME: the direct row gives modegestion 1; no row leaves widentct 0 and returns False.
        If contrat = NO_CONTRAT_AME Then
            sqlstr = "select * from mutuelles4 where numcontrat='" & quotesql(contrat) & "' and presta is null"
            dynsoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If dynsoc.EOF And dynsoc.BOF Then
                widentct = 0
            Else
                widentct = dynsoc.Fields!numero.Value
                ident = dynsoc.Fields!numero.Value
                modegestion = 1
                recherche_OC = True
            End If
        Else
            ' contratCMU140 true: same direct lookup, falling back to the general search when the
            ' contract has no row.
            If contratCMU140(benef, 0, modegestion, "", "", dateref, contrat) Then
                sqlstr = "select * from mutuelles4 where numcontrat='" & quotesql(contrat) & "' and presta is null"
                dynsoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If dynsoc.EOF And dynsoc.BOF Then
                    If Routage = "RO" Then
                        recherche_OC = recherche_OC_unique(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion, servicesstscomp(benef, dateref))
                    Else
                        recherche_OC = recherche_OC_separee(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion)
                    End If
                Else
                    widentct = dynsoc.Fields!numero.Value
                    ident = dynsoc.Fields!numero.Value
                    recherche_OC = True
                End If
            Else
                ' ACS contracts use the direct row only when facfse.Ident.tpcoordonne is set;
                ' otherwise, or with no row, the general search runs.
                If TPACS.estcontratcompACS(benef) <> "" Or contrat = NO_CONTRAT_ACS_A Or contrat = NO_CONTRAT_ACS_B Or contrat = NO_CONTRAT_ACS_C Then
                    sqlstr = "select * from mutuelles4 where numcontrat='" & quotesql(contrat) & "'"
                    dynsoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                    If dynsoc.EOF And dynsoc.BOF Or Not facfse.Ident.tpcoordonne Then
                        If Routage = "RO" Then
                            recherche_OC = recherche_OC_unique(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion, servicesstscomp(benef, dateref))
                        Else
                            recherche_OC = recherche_OC_separee(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion)
                        End If
                    Else
                        widentct = dynsoc.Fields!numero.Value
                        ident = dynsoc.Fields!numero.Value
                        If facfse.Ident.tpcoordonne Then modegestion = 1
                        recherche_OC = True
                    End If
                Else
                    If Routage = "RO" Then
                        recherche_OC = recherche_OC_unique(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion, servicesstscomp(benef, dateref))
                    Else
                        recherche_OC = recherche_OC_separee(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion)
                    End If
                End If
            End If
        End If
        ' dynsoc stays Nothing on the path that only calls the sub-searches, hence the check
        ' before closing.
        If dynsoc IsNot Nothing Then dynsoc.Close()
    End Function

    ''' <summary>
    ''' Returns its argument; under Option Strict Off the untyped value is converted to String on
    ''' return.
    ''' </summary>
    Public Function miseninter(ByRef mut) As String
        Return (mut)
    End Function

    ''' <summary>
    ''' Finds the convention numero (ident) for routing "RO" in three stages. It settles the AMC
    ''' number wnoamc, then gathers grouped-convention signatories from mutregroup, then queries
    ''' mutuelles4 for the specialty and lets the regime/caisse/centre patterns or the user choose a
    ''' row. A chosen row gives True and modegestion 1. An ambiguous AMC or an empty result gives
    ''' False with numOC "" and ident 0.
    ''' </summary>
    Function recherche_OC_unique(ByRef contrat As String, ByRef regime As String, ByRef caisse As String, ByRef centre As String, ByRef Routage As String, ByRef servicemutuelle As String, ByRef complementaireEDI As String, ByRef numOC As String, ByRef ident As Object, ByRef modegestion As Object, ByRef wservicesstscomp As Object) As Boolean
        Dim tabamc() As String
        Dim trouve As Boolean
        Dim nbcorresp, nbregroup, nbchoix As Integer
        Dim dynsoc As DAO.Recordset
        Dim ls1 As String
        Dim indice As Integer
        Dim stconvgroupee As String
        Dim identtrouve As Boolean
        Dim wnoamc As String
        Dim tabsignataire() As String = Nothing
        ls1 = ""
        nbcorresp = 0
        nbregroup = 0
        wnoamc = ""
        stconvgroupee = "0"
        ' An incoming numOC is used as is. Without one, and with no servicemutuelle or STS
        ' service, mutcorresp rows whose regcaicen starts with the regime ("*" is the DAO LIKE
        ' wildcard) are scanned. A row counts when its mutnum pattern matches contrat and its
        ' regcaicen matches regime, caisse and centre.
        If numOC <> "" Then
            wnoamc = numOC
        Else
            If servicemutuelle = "" And wservicesstscomp = "" Then
                ls1 = "select * from mutcorresp where  regcaicen like '" & quotesql(regime) & "*' order by regcaicen, mutnum"
                dynsoc = bdd.OpenRecordset(ls1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If dynsoc.EOF And dynsoc.BOF Then
                    wnoamc = ""
                Else
                    Do
                        If compinterro(contrat, videsinull(dynsoc.Fields!mutnum)) And okcorreg(regime, caisse, centre, dynsoc.Fields!regcaicen) Then
                            wnoamc = videsinull(dynsoc.Fields!noamc)
                            nbcorresp = nbcorresp + 1
                        End If
                        dynsoc.MoveNext()
                    Loop While Not dynsoc.EOF
                    dynsoc.Close()
                    dynsoc = Nothing
                    ' More than one matching correspondence is ambiguous, so the search stops;
                    ' exactly one sets numOC, and none leaves it empty.
                    If nbcorresp > 1 Then
                        recherche_OC_unique = False
                        numOC = ""
                        ident = 0
                        Exit Function
                    End If
                    numOC = wnoamc
                End If
            Else
                ' The first 10 characters of servicemutuelle serve as the AMC number.
                wnoamc = Left(servicemutuelle, 10)
            End If
        End If
        If wservicesstscomp = "" Then
            ' Each mutregroup RO row whose critsec fits adds its AMC and signatory; the arrays are
            ' filled from index 1 via ReDim Preserve, leaving index 0 unused.
            ls1 = "select * from mutregroup where (critsec like '" & quotesql(regime) & "*' or critsec is null or critsec='') and typconv='RO'"
            If wnoamc <> "" Then ls1 = ls1 & " and AMC='" & quotesql(wnoamc) & "'"
            ls1 = ls1 & " order by critsec"
            dynsoc = bdd.OpenRecordset(ls1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (dynsoc.EOF And dynsoc.BOF) Then
                Do
                    If okcorreg(regime, caisse, centre, dynsoc.Fields!critsec) Then
                        nbregroup = nbregroup + 1
                        ReDim Preserve tabamc(nbregroup)
                        ReDim Preserve tabsignataire(nbregroup)
                        tabamc(nbregroup) = videsinull(dynsoc.Fields!AMC)
                        stconvgroupee = "1"
                        tabsignataire(nbregroup) = videsinull(dynsoc.Fields!orgsignataire)
                    End If
                    dynsoc.MoveNext()
                Loop While Not dynsoc.EOF
            End If
            dynsoc.Close()
            dynsoc = Nothing
            ' With no group and no AMC number, the contract number itself is used for the
            ' numcontrat filter below.
            If nbregroup = 0 And wnoamc = "" Then wnoamc = contrat
        Else
            ' An STS service value replaces the AMC number and skips the grouping step, leaving
            ' stconvgroupee "0".
            wnoamc = wservicesstscomp
        End If
        ls1 = "select * from mutuelles4 where "
        ' Candidates: this specialty, no presta, typepresta M or null, RO or blank convention
        ' type, secondary criterion blank or starting with the regime; plus conventiongroupee
        ' null, grouped rows of the gathered signatories, or ungrouped rows whose numcontrat is
        ' like wnoamc.
        ls1 = ls1 & "(specialite=" & situcps(situec).Fields(13) & ") and ((presta is null or presta='') and (typepresta is null or typepresta='M')) and (typeconvention is null or typeconvention='' or typeconvention='RO') and (criteresecondaire is null or criteresecondaire='' or criteresecondaire like '" & quotesql(regime) & "*')"
        ls1 = ls1 & " and (conventiongroupee is null "
        If stconvgroupee = "1" Then
            ls1 = ls1 & " or (conventiongroupee='1'"
            If nbregroup = 0 Then
                ls1 = ls1 & " and identsignataire=''"
            Else
                ls1 = ls1 & " and (identsignataire='" & quotesql(tabsignataire(1)) & "'"
                For indice = 2 To nbregroup
                    ls1 = ls1 & " or identsignataire='" & quotesql(tabsignataire(indice)) & "'"
                Next
                ls1 = ls1 & ")"
            End If
            ls1 = ls1 & ")"
        End If
        If stconvgroupee = "1" Or stconvgroupee = "0" Then
            ls1 = ls1 & " or (conventiongroupee='0'"
            If wnoamc <> "" Then ls1 = ls1 & " and numcontrat like '" & quotesql(wnoamc) & "'"
            ls1 = ls1 & ")"
        End If
        ls1 = ls1 & ") order by identsignataire"
        dynsoc = bdd.OpenRecordset(ls1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        trouve = True
        If dynsoc.EOF And dynsoc.BOF Then
            trouve = False
        Else
            ' With regime/caisse/centre given, trouve records whether any candidate's
            ' criteresecondaire fits them; MoveFirst then rewinds for the scans below.
            If regime & caisse & centre <> "" Then
                trouve = False
                Do While Not dynsoc.EOF
                    If okcorreg(regime, caisse, centre, dynsoc.Fields!criteresecondaire) Then trouve = True
                    dynsoc.MoveNext()
                Loop
            End If
            dynsoc.MoveFirst()
        End If
        ' Ungrouped search with no fitting candidate: retry on the specialty and regime prefix
        ' alone, dropping the contract and grouping filters.
        If Not trouve And stconvgroupee = "0" And wnoamc <> "" Then
            ls1 = "select * from mutuelles4 where (specialite=" & situcps(situec).Fields(13) & ") and ((presta is null or presta='') and (typepresta is null or typepresta='' or typepresta='M')) and (typeconvention is null or typeconvention='' or typeconvention='RO') and (criteresecondaire like '" & quotesql(regime) & "*')"
            dynsoc.Close()
            dynsoc = Nothing
            dynsoc = bdd.OpenRecordset(ls1, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        End If
        If dynsoc.EOF And dynsoc.BOF Then
            recherche_OC_unique = False
            numOC = ""
            ident = 0
            dynsoc.Close()
            dynsoc = Nothing
        Else
            ' A row equal to the incoming ident keeps an earlier choice. When none matches, the
            ' loop has reached EOF, so the snapshot's RecordCount then counts every row.
            identtrouve = False
            Do
                If ident = dynsoc.Fields!numero.Value Then
                    identtrouve = True
                    Exit Do
                End If
                dynsoc.MoveNext()
            Loop Until identtrouve Or dynsoc.EOF
            If Not identtrouve Then dynsoc.MoveFirst()
            ' The list is used when more than one row exists or the ini setting
            ' afficheconventionunique is 1 (its default). With one listed entry and the setting at
            ' 0, the value left by remplirlistecomp is taken without showing the dialog.
            If Not identtrouve And (dynsoc.RecordCount > 1 Or GetPrivateProfileint("general", "afficheconventionunique", 1, tcecini) = 1) Then
                windicechoixcomp = 0
                wcontchoixcomp = ""
                nbchoix = choixconvention.remplirlistecomp(dynsoc, choixconvention, choixconvention.lv1, regime & caisse & centre)
                If nbchoix = 0 Then
                    ident = 0
                    wcontchoixcomp = ""
                Else
                    If nbchoix = 1 And GetPrivateProfileint("general", "afficheconventionunique", 1, tcecini) = 0 Then
                        ident = windicechoixcomp
                        choixconvention.Close()
                    Else
                        choixconvention.ShowDialog()
                        My.Forms.choixconvention = Nothing
                        ident = windicechoixcomp
                        If ident = 0 Then numOC = ""
                    End If
                End If
                recherche_OC_unique = True
            Else
                ' Otherwise the first row from the current position whose criteresecondaire fits
                ' is taken, starting at the matched ident row when there is one; if none fits the
                ' result stays False.
                Do
                    If okcorreg(regime, caisse, centre, videsinull(dynsoc.Fields!criteresecondaire)) Then
                        ident = videsinull(dynsoc.Fields!numero)
                        recherche_OC_unique = True
                        Exit Do
                    End If
                    dynsoc.MoveNext()
                Loop While Not dynsoc.EOF
            End If
            modegestion = 1
            dynsoc.Close()
            dynsoc = Nothing
        End If
    End Function

    ''' <summary>
    ''' Finds a convention for routings other than "RO". complementaireEDI is parsed into up to two
    ''' convention types and four 3-character criteria, and mutregroup rows supply signatory/type
    ''' pairs. mutuelles4 rows of the specialty for those pairs, or with the contract as signatory,
    ''' are then matched or offered to the user. Success sets modegestion 2, which traiteindictrt
    ''' later uses to pick the AMC reference date.
    ''' </summary>
    Function recherche_OC_separee(ByRef contrat As String, ByRef regime As String, ByRef caisse As String, ByRef centre As String, ByRef Routage As String, ByRef servicemutuelle As String, ByRef complementaireEDI As String, ByRef numOC As String, ByRef ident As Integer, ByRef modegestion As Object) As Boolean
        Dim nbregroup As Integer
        Dim nbchoix As Integer
        Dim dynsoc As DAO.Recordset
        Dim indice As Integer
        Dim identtrouve As Boolean
        Dim wcontrat As String = ""
        Dim stconvgroupee As String = ""
        Dim tabsignataire() As String = Nothing
        Dim tabamc() As String = Nothing
        Dim tabtypconv() As String = Nothing
        Dim typconv1 As String = ""
        Dim typconv2 As String = ""
        Dim crit1 As String = ""
        Dim crit2 As String = ""
        Dim crit3 As String = ""
        Dim crit4 As String = ""
        stconvgroupee = "0"
        wcontrat = contrat
        typconv1 = Routage
        ' Layout by first character: "1" puts the type at 2–3 and a criterion at 4–6; "2" puts
        ' types at 2–3 and 4–5 and criteria at 6, 9, 12 and 15. Example: "1AB123" yields typconv1
        ' "AB" and crit1 "123". Any other first character keeps Routage as the type, with no
        ' criterion.
        If Trim(Left(complementaireEDI, 1)) = "" Then
            crit1 = ""
            typconv1 = ""
        Else
            Select Case Left(complementaireEDI, 1)
                Case "1"
                    typconv1 = Mid(complementaireEDI, 2, 2)
                    crit1 = Mid(complementaireEDI, 4, 3)
                Case "2"
                    typconv1 = Mid(complementaireEDI, 2, 2)
                    typconv2 = Mid(complementaireEDI, 4, 2)
                    crit1 = Mid(complementaireEDI, 6, 3)
                    crit2 = Mid(complementaireEDI, 9, 3)
                    crit3 = Mid(complementaireEDI, 12, 3)
                    crit4 = Mid(complementaireEDI, 15, 3)
            End Select
        End If
        ' The where clause is built from optional parts; with neither criterion nor type it is
        ' left bare, so the AMC condition below must then be added without "and".
        If crit1 = "" Then
            If typconv1 = "" Then
                sqlstr = "select * from mutregroup where"
            Else
                sqlstr = "select * from mutregroup where (critsec is null or critsec='" & quotesql(crit1) & "')"
            End If
        Else
            sqlstr = "select * from mutregroup where (critsec='" & quotesql(crit1) & "'"
            If crit2 <> "" Then sqlstr = sqlstr & " or critsec='" & quotesql(crit2) & "'"
            If crit3 <> "" Then sqlstr = sqlstr & " or critsec='" & quotesql(crit3) & "'"
            If crit4 <> "" Then sqlstr = sqlstr & " or critsec='" & quotesql(crit4) & "'"
            sqlstr = sqlstr & " or critsec is null or critsec='') "
        End If
        If typconv1 <> "" Then
            If typconv2 <> "" Then
                sqlstr = sqlstr & " and (typconv='" & quotesql(typconv1) & "' or typconv='" & quotesql(typconv2) & "')"
            Else
                sqlstr = sqlstr & " and typconv='" & quotesql(typconv1) & "'"
            End If
        End If
        If wcontrat <> "" Then
            If crit1 = "" And typconv1 = "" Then
                sqlstr = sqlstr & " AMC='" & quotesql(wcontrat) & "'"
            Else
                sqlstr = sqlstr & " and AMC='" & quotesql(wcontrat) & "'"
            End If
        End If
        sqlstr = sqlstr & " order by critsec"
        ' Nothing to filter on: no query runs and the result is False.
        If wcontrat = "" And crit1 = "" And typconv1 = "" Then
            recherche_OC_separee = False
            numOC = ""
        Else
            dynsoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (dynsoc.EOF And dynsoc.BOF) Then
                Do
                    nbregroup = nbregroup + 1
                    ReDim Preserve tabamc(nbregroup)
                    ReDim Preserve tabsignataire(nbregroup)
                    ReDim Preserve tabtypconv(nbregroup)
                    tabamc(nbregroup) = videsinull(dynsoc.Fields!AMC)
                    stconvgroupee = "1"
                    tabsignataire(nbregroup) = videsinull(dynsoc.Fields!orgsignataire)
                    tabtypconv(nbregroup) = videsinull(dynsoc.Fields!typconv)
                    dynsoc.MoveNext()
                Loop While Not dynsoc.EOF
            End If
            dynsoc.Close()
            ' No group and no contract number leaves nothing to search mutuelles4 with.
            If nbregroup = 0 And wcontrat = "" Then
                recherche_OC_separee = False
                numOC = ""
            Else
                ' Each grouped signatory is paired with its own convention type; the contract
                ' number is also accepted as a signatory in its own right.
                sqlstr = "select * from mutuelles4 where (specialite=" & situcps(situec).Fields(13) & ") and "
                If nbregroup = 0 Then
                    sqlstr = sqlstr & " identsignataire='" & quotesql(wcontrat) & "'"
                Else
                    sqlstr = sqlstr & "((identsignataire='" & quotesql(tabsignataire(1)) & "' and typeconvention='" & quotesql(tabtypconv(1)) & "')"
                    For indice = 2 To nbregroup
                        sqlstr = sqlstr & " or (identsignataire='" & quotesql(tabsignataire(indice)) & "' and typeconvention='" & quotesql(tabtypconv(indice)) & "')"
                    Next
                    sqlstr = sqlstr & " or identsignataire='" & quotesql(wcontrat) & "')"
                End If
                If typconv1 <> "" Then
                    If typconv2 <> "" Then
                        sqlstr = sqlstr & " and (typeconvention='" & quotesql(typconv1) & "' or typeconvention='" & quotesql(typconv2) & "')"
                    Else
                        sqlstr = sqlstr & " and typeconvention='" & quotesql(typconv1) & "'"
                    End If
                End If
                dynsoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If dynsoc.EOF And dynsoc.BOF Then
                    recherche_OC_separee = False
                    numOC = ""
                Else
                    identtrouve = False
                    Do
                        If ident = dynsoc.Fields!numero.Value Then
                            identtrouve = True
                            Exit Do
                        End If
                        dynsoc.MoveNext()
                    Loop Until identtrouve Or dynsoc.EOF
                    If Not identtrouve Then dynsoc.MoveFirst()
                    ' As in recherche_OC_unique, the loop above has reached EOF whenever no ident
                    ' matched, so RecordCount is complete. The form is shown, filled and hidden
                    ' before ShowDialog, which cannot open a form that is already visible.
                    If (dynsoc.RecordCount > 1 Or GetPrivateProfileint("general", "afficheconventionunique", 1, tcecini) = 1) And Not identtrouve Then
                        choixconvention.Show()
                        windicechoixcomp = 0
                        wcontchoixcomp = ""
                        nbchoix = choixconvention.remplirlistecomp(dynsoc, choixconvention, choixconvention.lv1, "")
                        choixconvention.Visible = False
                        choixconvention.ShowDialog()
                        My.Forms.choixconvention = Nothing
                        ident = windicechoixcomp
                        ' With no contract chosen in a grouped search, numOC falls back to the
                        ' contract that was given.
                        If wcontchoixcomp = "" And stconvgroupee = "1" Then
                            numOC = wcontrat
                        Else
                            numOC = wcontchoixcomp
                        End If
                        recherche_OC_separee = True
                    Else
                        ' No dialog: without groups the first row is taken. With groups, the first
                        ' row whose criteresecondaire fits is taken, and numOC comes from its
                        ' numcontrat, or from the given contract when that is blank.
                        If nbregroup = 0 Then
                            ident = videsinull(dynsoc.Fields!numero)
                            recherche_OC_separee = True
                        Else
                            Do
                                If okcorreg(regime, caisse, centre, videsinull(dynsoc.Fields!criteresecondaire)) Then
                                    If videsinull(dynsoc.Fields!numcontrat) = "" And stconvgroupee = "1" Then
                                        numOC = wcontrat
                                    Else
                                        numOC = videsinull(dynsoc.Fields!numcontrat)
                                    End If
                                    ident = videsinull(dynsoc.Fields!numero)
                                    recherche_OC_separee = True
                                    Exit Do
                                End If
                                dynsoc.MoveNext()
                            Loop While Not dynsoc.EOF
                        End If
                    End If
                    ' Set whenever candidate rows existed, even when no row fitted.
                    modegestion = 2
                End If
                dynsoc.Close()
            End If
        End If
    End Function

    ''' <summary>
    ''' Tests whether a regime/caisse/centre triple fits a packed pattern: characters 1–2 for the
    ''' regime, 3–5 for the caisse and 6–9 for the centre, each compared by compinterro so "?" acts
    ''' as a wildcard. Accepts a string or a field object; a DBNull field gives False and an empty
    ''' pattern gives True. Example: "01???0001" fits regime "01", caisse "751", centre "0001".
    ''' </summary>
    Function okcorreg(reg As String, cai As String, cen As String, regcaicenbrut As Object) As Boolean
        Dim regcaicen As String
        Dim wcai As String = cai
        okcorreg = False
        If TypeOf regcaicenbrut Is String Then
            regcaicen = regcaicenbrut
        Else
            If IsDBNull(regcaicenbrut.value) Then Exit Function
            regcaicen = regcaicenbrut.value
        End If
        If regcaicen = "" Then
            okcorreg = True
        Else
            ' For regime "02" a caisse ending in 5 is compared as if it ended in 1, so "755" is
            ' tested as "751".
            If reg = "02" Then
                If Right(wcai, 1) = "5" Then wcai = Left(wcai, 2) & "1"
            End If
            If compinterro(reg, Left(regcaicen, 2)) Then
                If compinterro(wcai, Mid(regcaicen, 3, 3)) Then
                    If compinterro(cen, Mid(regcaicen, 6, 4)) Then okcorreg = True
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' True when both values have the same length and each character of un equals the one in deux,
    ''' a "?" in deux matching anything. The wildcard works only in the second argument:
    ''' compinterro("123", "1?3") is True, compinterro("1?3", "123") is False.
    ''' </summary>
    Function compinterro(ByRef un, ByRef deux) As Boolean
        Dim i As Integer
        compinterro = True
        If Len(un) <> Len(deux) Then
            compinterro = False
        Else
            For i = 1 To Len(un)
                If Mid(un, i, 1) <> Mid(deux, i, 1) And Mid(deux, i, 1) <> "?" Then
                    compinterro = False
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Like compinterro, but first pads the shorter value with "?" to the same length. Padding in
    ''' deux makes trailing positions wildcards, so compinterroacte("ABC", "AB") is True. Padding in
    ''' un must match literally, so compinterroacte("AB", "ABC") is False.
    ''' </summary>
    Function compinterroacte(ByRef un, ByRef deux) As Boolean
        Dim wdeux As String
        Dim i As Integer
        compinterroacte = True
        Dim wun As String = un
        wdeux = deux
        If Len(un) <> Len(deux) Then
            If Len(un) < Len(deux) Then
                For i = Len(un) + 1 To Len(deux)
                    wun = wun & "?"
                Next
            Else
                For i = Len(deux) + 1 To Len(un)
                    wdeux = wdeux & "?"
                Next
            End If
        End If
        If Len(wun) <> Len(wdeux) Then
            compinterroacte = False
        Else
            For i = 1 To Len(wun)
                If Mid(wun, i, 1) <> Mid(wdeux, i, 1) And Mid(wdeux, i, 1) <> "?" Then
                    compinterroacte = False
                    Exit For
                End If
            Next
        End If
    End Function

    ''' <summary>
    ''' Writes AMC as the STS service of the beneficiary's complementary entry whose rights period
    ''' contains dateavoir. Periods and mutuelle entries are paired by index, and the beneficiary
    ''' must have at least one period.
    ''' </summary>
    Public Sub majamcmutuelle(ByRef ind, ByRef AMC, ByRef dateavoir)
        Dim dateG As Date
        Dim Datefin As Date
        Dim stDate As String
        Dim Index As Integer
        If Not (VITALE.cbenef(ind).nbpermutuelle > 0) Then
            Exit Sub
        End If
        For Index = 1 To VITALE.cbenef(ind).nbpermutuelle
            ' Start and end fields are read as year in characters 1–4, month in 5–6 and day in
            ' 7–8, rebuilt as day/month/year for IsDate and CDate.
            stDate = Mid(VITALE.cbenef(ind).perdmut(Index).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid(VITALE.cbenef(ind).perdmut(Index).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid(VITALE.cbenef(ind).perdmut(Index).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
            ' An unreadable date stops the whole update, not just this period.
            If Not IsDate(stDate) Then Exit Sub
            dateG = CDate(stDate)
            stDate = Mid(VITALE.cbenef(ind).perdmut(Index).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid(VITALE.cbenef(ind).perdmut(Index).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid(VITALE.cbenef(ind).perdmut(Index).Fields(VITALE_MUT_FINDROITS), 1, 4)
            If Not IsDate(stDate) Then Exit Sub
            Datefin = CDate(stDate)
            ' Only periods with a mutuelle entry at the same index are considered. The first
            ' period containing dateavoir, bounds inclusive, gets the trimmed AMC, and the loop
            ' then ends.
            If VITALE.cbenef(ind).nbmutuelle >= Index Then
                If DateDiff(DateInterval.Day, CDate(dateavoir), dateG) <= 0 And DateDiff(DateInterval.Day, CDate(dateavoir), Datefin) >= 0 Then
                    If VITALE.cbenef(ind).mutuelle(Index).Fields(VITALE_MUT_SERVICESSTS) <> AMC Then VITALE.cbenef(ind).mutuelle(Index).Fields(VITALE_MUT_SERVICESSTS) = Trim(AMC)
                    Exit Sub
                End If
            End If
        Next
    End Sub
End Module
