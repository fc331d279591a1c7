' Decides how a claim's complementary coverage (mutuelle / AMC) is handled: it picks the treatment
' indicator and the STS routing code, resolves routing, host and domain from a convention row,
' computes the complementary reimbursement, and finds which organisation (OC) and convention row
' in mutuelles4 apply. Shared state flows through the module fields (enrmut, the choixcmu* flags,
' cmuenvoidirect) and through facfse.ident, VITALE, widentct, situcps(situec), the bdd database
' and the shared sqlstr text, which several functions overwrite. rembcomp chains voirtauxmut
' (rates from mutuelles4) into voirlimite (ceiling) before choosing the amount paid. recherche_OC
' hands off to recherche_OC_unique when Routage is "RO" and to recherche_OC_separee otherwise.
' Both match region codes through okcorreg, which relies on the '?' wildcard comparison in
' compinterro.
Imports DAO

Public Module Mutuelles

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

    ''' <summary>
    ''' Current contract for the claim being built; voircompmutuelle140 fills nocontrat from the AME
    ''' constant, the imported XML contract or the number the user typed.
    ''' </summary>
    Public enrmut As contratmutuelle
    Public choixACS As Boolean
    Public choixcmucaisse As Boolean
    ''' <summary>
    ''' traiteindictrt reads choixcmucaisse, choixcmuautre and this flag; choixcmureferencee only
    ''' counts when cmuenvoidirect is also True.
    ''' </summary>
    Public choixcmureferencee As Boolean
    Public choixcmuautre As Boolean
    Public choixcmusortant As Boolean
    Public nocmuautre As String
    Public cmuenvoidirect As Boolean

    ''' <summary>
    ''' Turns a value into text for a quoted SQL literal: Nothing or DBNull gives "", and each
    ''' apostrophe is doubled (O'Neil becomes O''Neil). Every query in the module passes its string
    ''' values through this before putting them between quotes.
    ''' </summary>
    Private Function sqlchaine(ByVal valeur As Object) As String
        If valeur Is Nothing OrElse IsDBNull(valeur) Then Return ""
        Return Replace(CStr(valeur), "'", "''")
    End Function

    ''' <summary>
    ''' Maps a Boolean to 0 (False) or 1 (True), so traiteindictrt can combine it numerically with
    ''' another flag.
    ''' </summary>
    Public Function zerosifaut(ByRef entree) As Short

        If Not entree Then : Return 0 : Else : Return 1 : End If

    End Function

    ''' <summary>
    ''' Returns the treatment-indicator code for the claim. modegestion 1 takes the code from the
    ''' card, from the CMU choices or from the entered value; any other mode relies on the
    ''' attestation usage, then on the card, then on the entered value. The card value is looked up
    ''' first, because both branches may need it.
    ''' </summary>
    Public Function traiteindictrt(ByRef modegestion As Integer, ByRef presencevitale As Boolean, ByRef beneficiairevitale As Integer, ByRef presenceAttestationB As Boolean, ByVal tagDonneesFiches As Boolean, _
          ByRef valeursaisie As String, ByRef usageattestation As Object, ByRef tphtp As Object) As String

        ' modegestion=1 si gestion assuré, 2 si gestion conv
        ' presenceattestation=true si attestation papier
        ' cbeneficiaire si vitale

        Dim wpresence As Integer
        Dim indretour As String

        traiteindictrt = ""

        ' Boolean Or Short is a numeric Or here: True becomes -1, so False with tagDonneesFiches
        ' True gives 0 Or 1 = 1 and True with False gives -1. Only "zero or not" matters at the
        ' test below.
        wpresence = presenceAttestationB Or zerosifaut(tagDonneesFiches)

        indretour = ""

        If presencevitale Then

            'windcomp est une variable globale à renseigner
            If modegestion = 2 Then
                ' The reference date depends on the mode: mode 2 uses the AMC date and every other
                ' mode uses the AMO date. windcomp is the index of the complementary entry valid
                ' at that date, and 0 or less means none.
                windcomp = vbcartevitale.inddroitscomp140(beneficiairevitale, date_de_reference_AMC)
            Else
                windcomp = vbcartevitale.inddroitscomp140(beneficiairevitale, date_de_reference_AMO)
            End If

            If windcomp > 0 Then
                If VITALE.cbenef(beneficiairevitale).nbmutuelle > 0 Then
                    indretour = VITALE.cbenef(beneficiairevitale).mutuelle(windcomp).Fields(VITALE_MUT_INDICTRT)
                End If
                ' The donneescomp value is assigned after the mutuelle value, so when the
                ' beneficiary has both, the donneescomp indicator wins.
                If VITALE.cbenef(beneficiairevitale).nbdonneescomp > 0 Then
                    indretour = VITALE.cbenef(beneficiairevitale).donneescomp(1).Fields(VITALE_COMPL_INDICTRT)
                End If
            End If

        End If


        If modegestion = 1 Then

            If presencevitale Then

                ' Any CMU condition forces the literal "62" even if the card carries its own
                ' indicator; a blank card indicator defaults to "01".
                If facfse.ident.topcmu Or choixcmucaisse Or choixcmuautre Or (choixcmureferencee And cmuenvoidirect) Then
                    traiteindictrt = "62"
                ElseIf Trim(indretour) = "" Then
                    traiteindictrt = "01"
                Else
                    traiteindictrt = indretour
                End If

            Else

                If choixcmucaisse Or choixcmuautre Or (choixcmureferencee And cmuenvoidirect) Then
                    traiteindictrt = "62"

                ElseIf modegestion = 1 And Trim(facfse.ident.cc.contrat) = NO_CONTRAT_AME And Not facfse.ident.en_AME Then
                    traiteindictrt = "02"
                    traiteindictrt = "01"
                ElseIf Trim(valeursaisie) = "" Then
                    traiteindictrt = "01"

                Else
                    traiteindictrt = valeursaisie
                End If

            End If

        Else

            ' Paper attestation, data sheets or piecejustif "0": usageattestation "0" keeps the
            ' typed value (or "00" when it is blank), and any other usage gives the literal "32".
            If wpresence <> 0 Or facfse.ident.cc.piecejustif = "0" Then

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

                ' With no attestation, the card indicator is used first and the typed value only
                ' when tagDonneesFiches is set; otherwise the result stays "".
                If Trim(indretour) <> "" Then
                    traiteindictrt = indretour
                ElseIf tagDonneesFiches Then
                    traiteindictrt = valeursaisie
                End If

            End If

        End If

        ' Only mode 2 warns about an empty indicator, and the empty string is still returned to
        ' the caller.
        If traiteindictrt = "" And modegestion = 2 Then
            MsgBox("Indicateur de traitement non renseigné")
        End If


    End Function


    ''' <summary>
    ''' Chooses the STS routing code for treatment types 1 to 4 and puts it in retour. The function
    ''' returns -1 when the chosen code is the typed value and differs from the convention, or when
    ''' no convention exists, and 0 otherwise. Each case first accepts the convention code when the
    ''' typed or card value agrees with it. For other treatment values, retour stays "" and the
    ''' result is 0.
    ''' </summary>
    Public Function traiteaiguillagests(ByVal traitement As Short, ByVal presenceenvitale As Boolean, ByVal presenceattestation As Boolean, ByVal presenceconvention As Short, ByVal valeurvitale As String, _
        ByVal valeursaisie As String, ByVal valeurconvention As String, ByVal usageatt As Integer, ByRef retour As String, ByRef wrsmut As Object) As Short

        ' presenceenvitale=true si carte vitale
        ' presenceattestation=true si attestation papier

        traiteaiguillagests = 0 : retour = ""

        Select Case traitement

            Case 1, 2

                ' The typed code agrees with the convention, so the convention value is returned
                ' with 0.
                If presenceattestation And presenceconvention <> 0 Then
                    If valeursaisie = valeurconvention Then

                        retour = valeurconvention
                        Return 0
                    End If
                End If

                ' A card code that is blank or equals the convention also gives the convention
                ' value.
                If presenceenvitale And presenceconvention <> 0 Then
                    If valeurvitale = valeurconvention Or Trim(valeurvitale) = "" Then

                        retour = valeurconvention
                        Return 0
                    End If
                End If

                ' Card only and a different code: types 1 and 2 accept the card value without any
                ' message.
                If presenceenvitale And presenceconvention <> 0 And Not presenceattestation Then
                    retour = valeurvitale
                    Return 0
                End If

                ' With an attestation, usageatt 0 keeps the typed code and flags -1, and usageatt
                ' 1 keeps the convention code. Any other usageatt falls through to the final
                ' choice below.
                If presenceattestation And presenceconvention <> 0 Then
                    If usageatt = 0 Then
                        retour = valeursaisie
                        traiteaiguillagests = -1
                        Exit Function
                    ElseIf usageatt = 1 Then
                        retour = valeurconvention
                        Return 0
                    End If

                End If


                ' Final fallback: with an attestation and no convention, the typed code is kept
                ' with -1; otherwise a convention code, if present, is used.
                If presenceattestation And presenceconvention = 0 Then
                    retour = valeursaisie
                    traiteaiguillagests = -1
                ElseIf presenceconvention <> 0 Then
                    retour = valeurconvention
                End If

            Case 3

                If presenceattestation And presenceconvention <> 0 Then
                    If valeursaisie = valeurconvention Then

                        retour = valeurconvention
                        Return 0
                    End If
                End If


                If presenceenvitale And presenceconvention <> 0 Then
                    If valeurvitale = valeurconvention Or Trim(valeurvitale) = "" Then

                        retour = valeurconvention
                        Return 0
                    End If
                End If

                ' Type 3 with card only and a code that differs from the convention returns 0
                ' without assigning retour, so the caller receives the empty string set at entry.
                ' A warning is shown in mode 2.
                If presenceenvitale And presenceconvention <> 0 And Not presenceattestation Then
                    If valeurvitale = "" Then
                        retour = valeurvitale
                        Return 0
                    End If
                    ' wrsmut is read late-bound; an activationsts value of "N" suppresses the
                    ' warning.
                    If facfse.ident.cc.modegestion = 2 And Not videsinull(wrsmut.fields("activationsts")) = "N" Then
                        MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & _
                                                    "Vous ne pourrez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                    End If
                    Return 0
                End If


                ' This block runs only when something was typed and activationsts is not "N";
                ' otherwise control reaches the no-convention check below.
                If presenceattestation And valeursaisie <> "" And presenceconvention <> 0 And Not videsinull(wrsmut.fields("activationsts")) = "N" Then
                    If usageatt = 0 Then
                        retour = valeursaisie
                        If facfse.ident.cc.modegestion = 2 Then
                            MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & _
                                                    "Vous ne pourrez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                            traiteaiguillagests = -1
                        End If
                        Exit Function
                    ElseIf usageatt = 1 Then
                        retour = valeurconvention
                        MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & _
                                                   "Le code de la convention sera utilisé" & Chr(10) & Chr(13) & _
                                                   "ou bien mettre éventuellement à jour la table des conventions")
                        Return 0
                    End If
                End If

                ' The typed code is kept with -1 even when there is no convention, and the message
                ' then quotes an empty convention value.
                If presenceattestation And presenceconvention = 0 And valeursaisie <> "" Then
                    retour = valeursaisie
                    MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & _
                                                       "Vous ne pourrez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                    traiteaiguillagests = -1

                ElseIf presenceconvention <> 0 Then
                    retour = valeurconvention
                End If

            ' Same order as type 3, but without the activationsts check. A card-only mismatch in
            ' mode 2 ends with -1; in other modes it falls through and ends on the convention
            ' code.
            Case 4

                If presenceattestation And presenceconvention <> 0 Then
                    If valeursaisie = valeurconvention Then

                        retour = valeurconvention
                        Return 0
                    End If
                End If

                If presenceenvitale And presenceconvention <> 0 Then
                    If valeurvitale = valeurconvention Or Trim(valeurvitale) = "" Then
                        retour = valeurconvention
                        Return 0
                    End If
                End If

                ' A card-only case with a non-empty mismatching code outside mode 2 skips the
                ' attestation blocks, because presenceattestation is False, and lands on retour =
                ' valeurconvention.
                If presenceenvitale And presenceconvention <> 0 And Not presenceattestation Then
                    If valeurvitale = "" Then
                        retour = valeurvitale
                        Return 0
                    ElseIf facfse.ident.cc.modegestion = 2 Then
                        MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & _
                                                "Vous ne pouvez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                        traiteaiguillagests = -1
                        Exit Function
                    End If
                End If


                If presenceattestation And Trim(valeursaisie) <> "" And presenceconvention <> 0 Then
                    If usageatt = 0 Then
                        retour = valeursaisie
                        If facfse.ident.cc.modegestion = 2 Then
                            MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & _
                                                        "Vous ne pouvez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                            traiteaiguillagests = -1
                        End If
                        Exit Function
                    ElseIf usageatt = 1 Then
                        retour = valeurconvention
                        MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & _
                                                      "Le code de la convention sera utilisé ou bien mettre éventuellement à jour la table des conventions")
                        Return 0
                    End If
                End If

                If presenceattestation And presenceconvention = 0 And valeursaisie <> "" Then
                    retour = valeursaisie
                    MsgBox("Code aiguillage STS présent sur le support différent du code présent dans la convention (" & valeurconvention & ")" & Chr(10) & Chr(13) & _
                                                       "Vous ne pouvez faire de DRE ou bien mettre éventuellement à jour la table des conventions")
                    traiteaiguillagests = -1
                ElseIf presenceconvention <> 0 Then
                    retour = valeurconvention
                End If


        End Select

    End Function


    ''' <summary>
    ''' Chooses the routing code. A typeconvention of "RO" always yields "RO". A typeaccord of "H"
    ''' uses the caller's Routage only when Routage, echote and ecdomaine are all non-empty and, for
    ''' a paper attestation, attestationpapier is not "1". Every other path returns the table's
    ''' routage field, trimmed. ws!Routage is the record field, not the parameter of the same name.
    ''' </summary>
    Public Function traiteroutage(ByRef ws As DAO.Recordset, ByVal Routage As Object, ByVal echote As Object, ByVal ecdomaine As String, ByVal attestation As Integer) As String
        ' attestation=1 si attestation papier
        If videsinull(ws!typeconvention) = "RO" Then
            traiteroutage = "RO"
        Else
            If videsinull(ws!typeaccord) = "H" Then
                If attestation = 1 Then
                    If videsinull(ws!attestationpapier) = "1" Then
                        traiteroutage = Trim(videsinull(ws!Routage))
                    ElseIf ecdomaine = "" Or echote = "" Or Routage = "" Then
                        traiteroutage = Trim(videsinull(ws!Routage))
                    Else
                        traiteroutage = Routage
                    End If
                Else
                    If ecdomaine = "" Or echote = "" Or Routage = "" Then
                        traiteroutage = Trim(videsinull(ws!Routage))
                    Else
                        traiteroutage = Routage
                    End If
                End If

            Else
                traiteroutage = Trim(videsinull(ws!Routage))
            End If
        End If

    End Function

    ''' <summary>
    ''' Same decision as traiteroutage, applied to the host: the caller's echote is returned only
    ''' under the same conditions, otherwise the trimmed hote field. There is no "RO" shortcut here.
    ''' </summary>
    Public Function traitehote(ByVal ws As DAO.Recordset, ByVal Routage As String, ByVal echote As String, ByVal ecdomaine As String, ByVal attestation As Short) As String
        ' attestation=1 si attestation papier
        If videsinull(ws!typeaccord) = "H" Then
            If attestation = 1 Then
                If videsinull(ws!attestationpapier) = "1" Then
                    traitehote = Trim(videsinull(ws!hote))
                ElseIf ecdomaine = "" Or echote = "" Or Routage = "" Then
                    traitehote = Trim(videsinull(ws!hote))
                Else
                    traitehote = echote
                End If
            Else
                If ecdomaine = "" Or echote = "" Or Routage = "" Then
                    traitehote = Trim(videsinull(ws!hote))
                Else
                    traitehote = echote
                End If
            End If

        Else
            traitehote = Trim(videsinull(ws!hote))
        End If

    End Function


    ''' <summary>
    ''' Same decision for the domain. The caller's ecdomaine is used only when all three caller
    ''' values are non-empty; otherwise the domaine field is used. Carriage returns are stripped
    ''' only on the two paper-attestation paths, so the other table paths keep any CR in the field.
    ''' </summary>
    Public Function traitedomaine(ByRef ws, ByRef Routage, ByRef echote, ByRef ecdomaine, ByRef attestation) As String

        If videsinull(ws.fields("typeaccord")) = "H" Then
            If attestation = 1 Then

                If videsinull(ws.fields("attestationpapier")) = "1" Then

                    traitedomaine = Trim(videsinull(ws.fields("domaine")))
                    traitedomaine = traitedomaine.Replace(Chr(13), "")

                ElseIf ecdomaine = "" Or echote = "" Or Routage = "" Then

                    traitedomaine = Trim(videsinull(ws.fields("domaine")))
                    traitedomaine = traitedomaine.Replace(Chr(13), "")
                Else
                    traitedomaine = ecdomaine
                End If
            Else
                If ecdomaine = "" Or echote = "" Or Routage = "" Then

                    traitedomaine = Trim(videsinull(ws.fields("domaine")))
                Else
                    traitedomaine = ecdomaine
                End If
            End If

        Else
            traitedomaine = Trim(videsinull(ws.fields("domaine")))
        End If


    End Function


    ''' <summary>
    ''' Builds the complementary base from the first mutuelles4 row with typepresta 'F' for the
    ''' contract. The base is capped at limforfait when that limit is non-zero and lower, reduced by
    ''' franchise, floored at 0, and zeroed when it falls under seuil. With no row, the theoretical
    ''' amount is returned unchanged.
    ''' </summary>
    Function totalrembcomp(ByVal contrat As contratmutuelle, ByVal montanttotaltheorique As Double, ByVal montanttotaldepense As Double, ByVal montanttotalAO As Double) As Double

        Dim baseremb As Double
        Dim sqlstr As String
        Dim rssoc As DAO.Recordset

        baseremb = montanttotaltheorique

        sqlstr = "select * from mutuelles4 where numcontrat='" & sqlchaine(contrat.nocontrat) & "' and typepresta='F' "

        rssoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        If Not (rssoc.EOF And rssoc.BOF) Then

            rssoc.MoveFirst()
            ' Example: theoretical 100, limforfait 80, franchise 10, seuil 50 gives 80, then 70,
            ' then 70 kept. With seuil 75 the result would be 0.
            If zerorsinull(rssoc!limforfait) <> 0 And zerorsinull(rssoc!limforfait) < baseremb Then _
                          baseremb = zerorsinull(rssoc!limforfait)
            baseremb = baseremb - zerorsinull(rssoc!franchise)
            If baseremb < 0 Then baseremb = 0
            If baseremb < zerorsinull(rssoc!seuil) Then baseremb = 0


        End If

        rssoc.Close()
        rssoc = Nothing

        Return baseremb

    End Function

    ''' <summary>
    ''' Computes the reimbursement ceiling into limiremb from strategy stratlimi, then floors it at
    ''' 0. Strategies outside 0 to 7 leave limiremb at the value the caller passed, floored at 0.
    ''' The return value is always 0; rembcomp reads the ceiling through the ByRef forfait argument.
    ''' </summary>
    Function voirlimite(ByRef montfactu, ByRef lbaseremb, ByRef ltauxremb, ByRef lcoef, ByRef lqte, ByRef stratlimi, ByRef tauxlimite, ByRef limfix1, ByRef limfix2, ByRef limiremb) As Short
        'stratlimi=strategie de limitation de remb prévue 1 pas ht du conv
        '=0 pas de limitation, 1 res % du conv ht ou pas, 2 % du conv ht et par rpport 
        '3 res limite fixée1, 4 % sur pas HT du conv puis % sur conv, 
        '5 % sur pas HT du conv puis % sur conv+lim fixée2, 6 %sr conv
        Select Case stratlimi
            Case 0
                ' Strategy 0: the billed amount minus the rounded statutory share. Example: billed
                ' 50, base 30, rate 70 gives 50 − arrondi1(21).
                limiremb = montfactu - arrondi1(lbaseremb * ltauxremb / 100)
            Case 1
                ' Strategy 1: tauxlimite percent of the billed amount, minus the statutory share.
                ' With tauxlimite 100 it matches strategy 0.
                limiremb = tauxlimite * montfactu / 100 - arrondi1(lbaseremb * ltauxremb / 100)
            Case 2
                limiremb = (tauxlimite / 100) * arrondi1(lbaseremb)

            Case 3
                limiremb = limfix1
            Case 4
                ' Strategies 4 and 6 compute the same product, tauxlimite percent of the statutory
                ' share, without rounding. Strategy 5 adds limfix2.
                limiremb = (tauxlimite / 100) * (lbaseremb * ltauxremb / 100)
            Case 5
                limiremb = (tauxlimite / 100) * (lbaseremb * ltauxremb / 100) + limfix2
            Case 6
                limiremb = (tauxlimite / 100) * (lbaseremb * ltauxremb / 100)
            Case 7
                limiremb = limfix2
        End Select
        If limiremb < 0 Then
            limiremb = 0
        End If
        Return 0
    End Function

    ''' <summary>
    ''' Refreshes a contract record. All rates and strategies are reset to zero in every branch, and
    ''' only typecontrat is read from the first mutuelles4 row of the contract. An empty or unknown
    ''' contract leaves typecontrat at 0. The shared sqlstr is overwritten.
    ''' </summary>
    Public Sub liremutuelle(ByRef contmut As contratmutuelle)

        If contmut.nocontrat = "" Then
            contmut.malpres = 0
            contmut.nrres = 0
            contmut.ortpres = 0
            contmut.phres = 0
            contmut.stmalpres = 0
            contmut.stnrpres = 0
            contmut.typecontrat = 0
        Else
            Dim rssoc As DAO.Recordset

            sqlstr = "select * from mutuelles4 where numcontrat='" & sqlchaine(contmut.nocontrat) & "'"
            rssoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

            If rssoc.EOF And rssoc.BOF Then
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
                contmut.typecontrat = zerosinull(rssoc!typecontrat)
            End If
            rssoc.Close()
            rssoc = Nothing
        End If

    End Sub


    ''' <summary>
    ''' Fetches complementary rate and limit settings for a contract. When tauxsecu is 0, the first
    ''' row without convent whose presta is empty or equals presta and whose typepresta matches
    ''' supplies the nr* rate fields. Otherwise an exact presta match under the current convention
    ''' supplies the mal* fields and limite1, with a generic presta-null row as fallback. Outputs
    ''' that are not found keep the caller's values. The result is always 0.
    ''' </summary>
    Function voirtauxmut(ByRef contp As contratmutuelle, ByRef tauxsecu As Object, ByRef typresta As Object, ByRef presta As Object, ByRef stratmut As Object, ByRef tauxmut As Object, ByRef stratlim As Object, ByRef tauxlim As Object, ByRef lim1 As Object, ByRef lim2 As Object) As Integer
        'tauxsecu indique si on a le taux secu, s'il vaut 0 on ne l'a pas

        Dim requete As String
        Dim rssoc As Recordset
        Dim newrs As Recordset

        If tauxsecu = 0 Then
            requete = "select * from mutuelles4 where numcontrat='" & sqlchaine(contp.nocontrat) & "' and (convent is null)"

            ' GetPrivateProfileint reads an integer from the tcecini settings file, with a default
            ' of 0. The option splits contracts into typecontrat above 89 or below 90.
            If GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then
                requete = requete & " and typecontrat>89"
            Else
                requete = requete & " and typecontrat<90"
            End If

            ' Descending presta order sets which row the loop below meets first when several rows
            ' qualify.
            requete = requete & " order by presta desc"

            rssoc = bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)

            If Not (rssoc.EOF And rssoc.BOF) Then

                rssoc.MoveFirst()
                While Not rssoc.EOF
                    If (videsinull(rssoc!presta) = "" Or videsinull(rssoc!presta) = presta) And videsinull(rssoc!typepresta) = typresta Then _
                        Exit While
                    rssoc.MoveNext()
                End While

                ' If rows exist but none matches, the cursor is at EOF and every output keeps its
                ' incoming value.
                If Not rssoc.EOF Then
                    stratmut = zerosinull(rssoc!stnrpres)
                    tauxmut = zerorsinull(rssoc!nrres)
                    stratlim = zerorsinull(rssoc!stratlimit)
                    lim2 = zerorsinull(rssoc!limforfait)
                    tauxlim = zerorsinull(rssoc!tauxlimit)
                    contp.typecontrat = zerosinull(rssoc!typecontrat)
                End If
            Else
                stratmut = 0
                tauxmut = 0
                stratlim = 0
                lim2 = 0
                tauxlim = 0
                contp.typecontrat = 0

            End If
        Else

            ' Field 12 of the current situcps row is the convention being matched; rows with a
            ' null convent, typepresta or presta act as wildcards.
            requete = "select * from mutuelles4 where numcontrat='" & sqlchaine(contp.nocontrat) & "'" & " and (convent is null or convent='" & sqlchaine(situcps(situec).Fields(12)) & "') and (typepresta is null or typePresta='" & sqlchaine(typresta) & "') and (presta is null or presta='" & sqlchaine(presta) & "')"
            If GetPrivateProfileint("options", "transfertversoct", 0, tcecini) = 1 Then
                requete = requete & " and typecontrat>89"
            Else
                requete = requete & " and typecontrat<90"
            End If

            rssoc = bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)

            If Not (rssoc.EOF And rssoc.BOF) Then

                rssoc.MoveFirst()
                While Not rssoc.EOF
                    If videsinull(rssoc!presta) = presta Then
                        stratmut = rssoc!stmalpres.value
                        tauxmut = rssoc!malpres.value
                        stratlim = rssoc!stratlimit.value
                        tauxlim = zerosinull(rssoc!tauxlimit)
                        lim1 = rssoc!limite1.value
                        lim2 = rssoc!limforfait.value
                        contp.typecontrat = zerosinull(rssoc!typecontrat)
                        ' An exact presta match jumps to cleanup, skipping the fallback query.
                        GoTo suite
                    End If
                    rssoc.MoveNext()
                End While

                ' Fallback: a row of the right typepresta with no presta and stnrpres 0. Its first
                ' row is taken without scanning.
                requete = "select * from mutuelles4 where numcontrat='" & sqlchaine(contp.nocontrat) & "'" & " and (convent is null or convent='" & sqlchaine(situcps(situec).Fields(12)) & "') and (typepresta='" & sqlchaine(typresta) & "') and (presta is null) and (stnrpres = 0)"
                newrs = bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                If Not (newrs.EOF And newrs.BOF) Then

                    newrs.MoveFirst()
                    stratmut = zerosinull(newrs!stmalpres)
                    tauxmut = zerosinull(newrs!malpres)
                    stratlim = zerosinull(newrs!stratlimit)
                    lim1 = zerosinull(newrs!limite1)
                    lim2 = zerosinull(newrs!limforfait)
                    contp.typecontrat = zerosinull(newrs!typecontrat)
                End If

            End If

        End If
' Both paths meet here. newrs is opened only by the fallback query, hence the Nothing test before
' closing it.
suite:
        rssoc.Close()
        rssoc = Nothing
        If Not newrs Is Nothing Then newrs.Close()
        Return 0

    End Function

    ''' <summary>
    ''' Computes the complementary amount into assucomp. The prestation type comes from the
    ''' specialty (field 13 of situcps: 18, 19 or 36 give "D", anything else "M"). voirtauxmut
    ''' supplies the strategy and rate, typecompl selects the formula, and voirlimite supplies the
    ''' ceiling. The result is always -1.
    ''' </summary>
    Function rembcomp(ByRef contrat As contratmutuelle, ByRef montantfac As Object, ByRef baseremb As Object, ByRef tauxremb As Object, ByRef prestacomp As Object, ByRef coefcomp As Object, ByRef qtecomp As Object, ByRef assucomp As Object) As Short
        Dim r As Double
        Dim typepresta As String
        Dim typecompl As Short
        Dim taux As Double
        Dim forfait As Double
        Dim stlimit As Short
        Dim tauxlimit As Double
        Dim lim1 As Double
        Dim lim2 As Double

        If (val(situcps(situec).Fields(13))) = 18 Or val(situcps(situec).Fields(13)) = 19 _
            Or (val(situcps(situec).Fields(13))) = 36 Then
            typepresta = "D"
        Else
            typepresta = "M"
        End If


        ' tauxremb is passed as tauxsecu, so a non-zero statutory rate takes the
        ' convention-specific lookup in voirtauxmut. If nothing is found, typecompl keeps its
        ' initial 0.
        Dim widentmut As Short = voirtauxmut(contrat, tauxremb, typepresta, prestacomp, stratmut:=typecompl, tauxmut:=taux, stratlim:=stlimit, tauxlim:=tauxlimit, lim1:=lim1, lim2:=lim2)


        Select Case typecompl

            Case 0 '=0 remb complet
                r = 0 ' sera fait plus tard avec montant total= 0+montant nr dans accesfse

            Case 1 '=1 comp eventuel sur pas remb ss
                ' Example: taux 100, billed 50, base 30, tauxremb 70 gives arrondi1(50 −
                ' arrondi1(21)), about 29.
                r = arrondi1((taux / 100) * montantfac - arrondi1(arrondi1(baseremb) * tauxremb / 100))

            Case 2 '=2 comp eventuel% du conv
                r = arrondi1(taux / 100 * arrondi1(baseremb))

            Case 3 '=3 comp eventuel pas sur du remb ss
                r = arrondi1(taux / 100 * (arrondi1(baseremb) - arrondi1(arrondi1(baseremb) * tauxremb / 100)))

            Case 4 '=4 comp eventuel  % sur pas remb ss
                r = arrondi1((taux / 100) * montantfac)
        End Select

        ' The ceiling comes back through the ByRef limiremb slot into forfait; lim2 travels as
        ' limfix2.
        Call voirlimite(montantfac, baseremb, tauxremb, coefcomp, qtecomp, stlimit, tauxlimit, lim1, lim2, forfait)

        'Maintenant que les montants sont calculés et limités, voyons ce que l'ON REMBOURSE AU PATIENT
        ' en principe, l'assurance complémentaire ne rembourse pas au delà de la limite calculée

        If r <= 0 Then
            ' A zero or negative computed amount (always so for strategy 0) pays lim2; otherwise
            ' the amount is capped at the ceiling. Example: r 29 with forfait 20 gives 20.
            assucomp = lim2
        ElseIf r <= forfait Then
            assucomp = r
        Else
            assucomp = forfait
        End If

        Return -1

    End Function


    ''' <summary>
    ''' Checks and settles complementary coverage for the current beneficiary benec. Returns False,
    ''' after clearing tpAmc_b and setting tpcomp to "N", when rights or the contract are missing.
    ''' May ask the user for a contract. Ends by recomputing bases, rates and totals. The no-AMC,
    ''' no-DRE path also recomputes totals but still returns False.
    ''' </summary>
    Function voircompmutuelle140() As Boolean

        ' affiche message si anomalie et retourne false , si tout va bien, retourne true

        Dim wdat2 As DateTime
        Dim acte_serie_1er As Boolean
        Dim resultatRechercheDate As Short
        Dim wcontrat As String
        Dim contratsaisi As String

        ' benec 0 means no beneficiary is selected, so the complementary part is switched off
        ' before anything else.
        If benec = 0 Then
            facfse.ident.tpAmc_b = False : facfse.ident.tpcomp = "N" : facfse.ident.mutuelleforcee = False
            voircompmutuelle140 = False
            Exit Function
        End If

        If Not facfse.ident.tpAmc_b And Not facfse.ident.avec_DRE And Not facfse.ident.en_dreSsFse Then
            ' siv ou pap seul sans dre
            facfse.ident.mutuelleforcee = False
            facfse.ident.tpcomp = "N"
            donfds.initSTSfds()
            calculbasetauxremb()
            Call calcultotfds(facfse.ident.tpAmo_b, facfse.ident.tpAmc_b, facfse.ident.regime_accident_de_travail = "08")
            voircompmutuelle140 = False : Exit Function
        End If

        ' Without gestiontopm, or with top_m_b or en_CMU set, control either fails or jumps to
        ' suite. The contract-selection block below runs only when gestiontopm is set and neither
        ' flag is.
        If Not gestiontopm Then

            If facfse.ident.tpAmc_b Then


                ' Rights must be "O" or "S" at the AMC reference date, and the statutory part must
                ' be active; otherwise the complementary part is dropped.
                If (vbcartevitale.voirdroitscomp(benec, date_de_reference_AMC, facfse.ident.en_AME, Date.MinValue) <> "O" And vbcartevitale.voirdroitscomp(benec, date_de_reference_AMC, facfse.ident.en_AME, Date.MinValue) <> "S") Or Not facfse.ident.tpAmo_b Then
                    ' anomalie d'exclusion : pas de droits à la complémentaire
                    facfse.ident.tpAmc_b = False : facfse.ident.tpcomp = "N"
                    voircompmutuelle140 = False : Exit Function
                Else
                    GoTo suite
                End If
            Else

                GoTo suite

            End If

        ElseIf facfse.ident.top_m_b Then

            Select Case facfse.ident.tpAmc_b

                Case True

                    If facfse.ident.tpAmo_b Then
                        GoTo suite
                    Else

                        ' anomalie d'exclusion par invalidité si karté vitale uniquement
                        facfse.ident.tpAmc_b = False : facfse.ident.tpcomp = "N"
                        voircompmutuelle140 = False : Exit Function
                    End If

                Case False

                    GoTo suite
            End Select

        ElseIf facfse.ident.en_CMU Then

            Select Case facfse.ident.tpAmo_b
                Case True
                    GoTo suite
                Case False
                    facfse.ident.tpAmc_b = False : facfse.ident.tpcomp = "N"
                    voircompmutuelle140 = False : Exit Function
            End Select
        End If


        If facfse.ident.tpAmc_b Or facfse.ident.avec_DRE Or facfse.ident.en_dreSsFse = True Then

            ' acte en série : prise en compte de la 1ere date chrono

            If facfse.ident.actes_en_serie = False Then
                acte_serie_1er = True
            End If

            'calcul de la date de référence AMO

            resultatRechercheDate = rech_date_AMO(date_de_reference_AMO, facfse.ident.datpres, facfse.ident.datfse, typps, situcps(situec).Fields(13), acte_serie_1er, date_de_reference_AMO, wdat2, VITALE.assure.Fields(VITALE_CODE_REGIME))

            If resultatRechercheDate <> 1 Then
                wdat2 = date_de_reference_AMO
            End If

            If facfse.ident.en_AME Then
                enrmut.nocontrat = NO_CONTRAT_AME
            End If

            ' A contract must be provided when the card gives no "O" rights at wdat2 or no
            ' convention row was found (widentct 0). This is skipped for a coordinated ACS
            ' contract, for topcmu, for a contract already forced, and for piecejustif "2".
            If (vbcartevitale.voirdroitscomp(benec, wdat2, facfse.ident.en_AME, Date.MinValue) <> "O" Or widentct = 0) And Not (TPACS.estcontratcompACS(benec, facfse.ident.en_AME) <> "" And facfse.ident.tpcoordonne) _
                And Not facfse.ident.topcmu And Not facfse.ident.mutuelleforcee And facfse.ident.cc.piecejustif <> "2" Then

                ' Imported claims take the XML contract, except that a CMU contract number without
                ' the attCmuXML flag is refused.
                If facfse.ident.encoursXml And facfse.ident.contratCompXML <> "" Then

                    If (facfse.ident.contratCompXML = NO_CONTRAT_CMU Or facfse.ident.contratCompXML = NO_CONTRAT_CMU_BIS) AndAlso Not facfse.ident.attCmuXML Then
                        MsgBox("Le contrat Indiqué est le contrat CMU" & Chr(10) & Chr(13) & "Indiquer ATTCMU pour indiquer que l'attestation papier CMU a été présentée")
                        facfse.ident.tpAmc_b = False : facfse.ident.tpcomp = "N"
                        voircompmutuelle140 = False : Exit Function
                    End If

                    VITALE.benef(benec).Fields(VITALE_COMPL_MUTUELLE) = facfse.ident.contratCompXML
                    enrmut.nocontrat = facfse.ident.contratCompXML
                    facfse.ident.mutuelleforcee = True

                Else

                    If enrmut.nocontrat <> "" Then
                        wcontrat = enrmut.nocontrat
                    Else
                        ' The proposal is the current contract or, if that is empty, the patient's
                        ' stored contract. wcontratcompm carries it into the parameters dialog and
                        ' holds the user's entry afterwards.
                        wcontrat = interface_librairie.getContratMutuelleBasePatient()
                    End If

                    wcontratcompm = wcontrat
                    interface_librairie.affiche_parametres_complementaires("", "")
                    contratsaisi = wcontratcompm

                    If contratsaisi = "" Then
                        facfse.ident.tpAmc_b = False : facfse.ident.tpcomp = "N"
                        voircompmutuelle140 = False : Exit Function
                    End If

                    ' CMU contract numbers must go through the CMU option instead, so they are
                    ' refused here.
                    If contratsaisi = NO_CONTRAT_CMU Or contratsaisi = NO_CONTRAT_CMU_BIS Or contratsaisi = NO_CONTRAT_CMU_TER Then
                        MsgBox("Le contrat Indiqué est le contrat CMU" & Chr(10) & Chr(13) & "Cochez la case CMU pour indiquer que l'attestation papier CMU a été présentée")
                        facfse.ident.tpAmc_b = False : facfse.ident.tpcomp = "N"
                        voircompmutuelle140 = False : Exit Function
                    End If

                    enrmut.nocontrat = contratsaisi
                    facfse.ident.mutuelleforcee = True

                End If

            End If

        End If
' Every successful path meets here. tpcomp mirrors tpAmc_b, and without AMC the forced flag and
' STS data are reset before the rates are recomputed.
suite:
        If facfse.ident.tpAmc_b Then
            facfse.ident.tpcomp = "O"
        Else
            facfse.ident.tpcomp = "N"
            facfse.ident.mutuelleforcee = False
            donfds.initSTSfds()
        End If


        Call calculbasetauxremb()

        ' STS pricing is run again only when the last STS call failed, automatic assistance is on
        ' and STS is in use.
        If STS.STS_ErreurRencontree And vbcartecps.STSassistanceAuto And utilisationSTS Then
            STS_Tarification(True, STS_DernierMotifAppel, STS_DernierNoPresta, True)
        End If


        calcultotfds(facfse.ident.tpAmo_b, facfse.ident.tpAmc_b, facfse.ident.regime_accident_de_travail = "08")
        Return True

    End Function

    ''' <summary>
    ''' Finds the convention row (ident, and widentct) for a contract. The AME contract and
    ''' contracts recognised by contratCMU140 or as ACS are first looked up directly as generic rows
    ''' in mutuelles4. Everything else, and direct misses, goes to recherche_OC_unique when Routage
    ''' is "RO" or to recherche_OC_separee otherwise.
    ''' </summary>
    Function recherche_OC(ByVal benef As Integer, ByVal dateref As Object, ByVal contrat As String, ByVal regime As String, ByVal caisse As String, ByVal centre As String, ByRef Routage As String, ByRef servicemutuelle As String, _
               ByRef complementaireEDI As String, ByRef numOC As String, ByRef ident As Integer, ByRef modegestion As Short) As Boolean
        ' ident identifiant de la table de la mutuelle trouvée STS ou non. le code card/papier est traité en interne

        Dim rssoc As DAO.Recordset

        If contrat = NO_CONTRAT_AME Then
            sqlstr = "select * from mutuelles4 where numcontrat='" & sqlchaine(contrat) & "' and presta is null"
            rssoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            ' For AME, a miss clears widentct and returns False without trying the other searches;
            ' a hit forces modegestion 1.
            If rssoc.EOF And rssoc.BOF Then
                widentct = 0
                recherche_OC = False
            Else
                widentct = rssoc.Fields("numero").Value
                ident = rssoc.Fields("numero").Value
                modegestion = 1
                recherche_OC = True
            End If
            rssoc.Close()
        Else
            If vbcartevitale.contratCMU140(CType(benef, Int16), 0, modegestion, "", "", CDate(dateref), contrat) Then
                sqlstr = "select * from mutuelles4 where numcontrat='" & sqlchaine(contrat) & "' and presta is null"
                rssoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If rssoc.EOF And rssoc.BOF Then
                    rssoc.Close()
                    If Routage = "RO" Then
                        Return recherche_OC_unique(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion, servicesstscomp(benef, dateref))
                    Else
                        Return recherche_OC_separee(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion)
                    End If
                Else
                    ' si la mutuelle 140 a été retrouvée
                    widentct = rssoc.Fields("numero").Value
                    ' A direct hit for a CMU contract returns True without changing modegestion
                    ' here.
                    ident = rssoc.Fields("numero").Value
                    rssoc.Close()
                    Return True
                End If

            ElseIf TPACS.estcontratcompACS(CType(benef, Int16), False) <> "" Or contrat = NO_CONTRAT_ACS_A Or contrat = NO_CONTRAT_ACS_B Or contrat = NO_CONTRAT_ACS_C Then

                sqlstr = "select * from mutuelles4 where numcontrat='" & sqlchaine(contrat) & "'"
                rssoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)

                ' An ACS row is used directly only for coordinated claims, which also force
                ' modegestion 1; otherwise the general search runs even when a row exists.
                If (rssoc.EOF And rssoc.BOF) Or Not facfse.ident.tpcoordonne Then
                    rssoc.Close()
                    If Routage = "RO" Then
                        Return recherche_OC_unique(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion, servicesstscomp(benef, dateref))
                    Else
                        Return recherche_OC_separee(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion)
                    End If
                Else
                    widentct = rssoc.Fields("numero").Value : ident = rssoc.Fields("numero").Value
                    rssoc.Close()
                    If facfse.ident.tpcoordonne Then modegestion = 1
                    Return True
                End If

            Else
                If Routage = "RO" Then
                    Return recherche_OC_unique(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion, servicesstscomp(benef, dateref))
                Else
                    Return recherche_OC_separee(contrat, regime, caisse, centre, Routage, servicemutuelle, complementaireEDI, numOC, ident, modegestion)
                End If
            End If
        End If


    End Function


    ''' <summary>
    ''' Returns its argument unchanged, as a String.
    ''' </summary>
    Function miseninter(ByRef mut) As String
        miseninter = mut
    End Function


    ''' <summary>
    ''' Searches for a single-routing ("RO") convention. It first settles the organisation code
    ''' ctconv: from numOC, from a scan of mutcorresp, or from the first 10 characters of
    ''' servicemutuelle. It then gathers signatory organisations from mutregroup and queries
    ''' mutuelles4 for generic rows of the current specialty. The row is chosen by the incoming
    ''' ident, by the user, or by the first region match. Any found row sets modegestion to 1.
    ''' </summary>
    Function recherche_OC_unique(ByRef contrat As String, ByRef regime As String, ByRef caisse As String, ByRef centre As String, ByRef Routage As String, ByRef servicemutuelle As String, _
              ByRef complementaireEDI As String, ByRef numOC As String, ByRef ident As Object, ByRef modegestion As Object, ByRef wservicesstscomp As Object) As Boolean

        Dim ctconv As String
        Dim newrs As Recordset
        Dim newrs3 As Recordset
        Dim AMCtab() As String = Nothing
        Dim orgtab() As String = Nothing
        Dim requete As String
        Dim nbamc As Integer = 0
        Dim nbamcutilisable As Integer = 0
        Dim wreconnaiss As Boolean
        Dim wbourrin As Integer
        Dim ctrats As String = ""
        Dim wrsAMCunique As String

        ctconv = "" : ctrats = "0" : recherche_OC_unique = False

        If numOC <> "" Then
            ' services ou organismes STS différents. on en choisit un
            ctconv = numOC

        ElseIf servicemutuelle = "" And wservicesstscomp = "" Then
            ' gestion master

            ' recherche par régime seulement
            wrsAMCunique = "select * from mutcorresp where  regcaicen like '" & sqlchaine(regime) & "*' order by regcaicen, mutnum"
            newrs3 = bdd.OpenRecordset(wrsAMCunique, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If newrs3.EOF And newrs3.BOF Then
                ctconv = ""
                newrs3.Close()
                newrs3 = Nothing
            Else
                Do While Not newrs3.EOF

                    If compinterro(contrat, videsinull(newrs3!mutnum)) And okcorreg(regime, caisse, centre, newrs3!regcaicen) Then
                        ctconv = videsinull(newrs3!noamc)
                        nbamcutilisable += 1
                    End If
                    newrs3.MoveNext()

                Loop
                newrs3.Close()
                newrs3 = Nothing

                If nbamcutilisable > 1 Then
                    recherche_OC_unique = False : numOC = "" : ident = 0
                    Exit Function

                Else
                    numOC = ctconv

                End If
            End If
        Else

            ctconv = Left(servicemutuelle, 10)
        End If

        ' pas de service, pas de cm STS paramétré. On cherche avec le regime seul et avancée.
        If wservicesstscomp = "" Then
            ' Rows with an empty or null critsec apply to every regime. Each row that passes
            ' okcorreg adds its AMC and signatory (arrays from index 1) and sets ctrats to "1", so
            ' nbamc is at least 1 whenever ctrats is "1".
            requete = "select * from mutregroup where (critsec like '" & sqlchaine(regime) & "*' or critsec is null or critsec='') and typconv='RO'"
            If ctconv <> "" Then requete = requete & " and AMC='" & sqlchaine(ctconv) & "'"
            requete = requete & " order by critsec"
            newrs3 = bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (newrs3.EOF And newrs3.BOF) Then
                Do While Not newrs3.EOF

                    If okcorreg(regime, caisse, centre, newrs3!critsec) Then
                        nbamc += 1
                        ReDim Preserve AMCtab(nbamc)
                        ReDim Preserve orgtab(nbamc)
                        AMCtab(nbamc) = videsinull(newrs3!AMC)

                        ctrats = "1"
                        orgtab(nbamc) = videsinull(newrs3!orgsignataire)

                    End If
                    newrs3.MoveNext()
                Loop
            End If
            newrs3.Close()
            newrs3 = Nothing

            ' With no signatory found and no organisation code, the contract number itself becomes
            ' the pattern matched against numcontrat.
            If nbamc = 0 And ctconv = "" Then
                ctconv = contrat
            End If
        Else
            ctconv = wservicesstscomp
        End If

        requete = "select * from mutuelles4 where "

        ' dans cette procédure on ne regarde pas le code régime principal de la carte vitale
        ' cette prise en compte a été faite avant
        ' condition spécialité
        requete = requete & "(specialite=" & situcps(situec).Fields(13) & ") and ((presta is null or presta='') and (typepresta is null or typepresta='M')) and (typeconvention is null or typeconvention='' or typeconvention='RO') and (criteresecondaire is null or criteresecondaire='' or criteresecondaire like '" & sqlchaine(regime) & "*')"
        requete = requete & " and (conventiongroupee is null "

        If ctrats = "1" Then
            ' si 1 ou plus services master ou emetteur STS ou AMC dans aiguillage STS
            ' on charge les contrats patrons emetteurs ou masters STS. on exclut les non STS
            requete = requete & " or (conventiongroupee='1'"
            If nbamc = 0 Then
                requete = requete & " and identsignataire=''"
            Else
                requete = requete & " and (identsignataire='" & sqlchaine(orgtab(1)) & "'"
                For wbourrin = 2 To nbamc
                    requete = requete & " or identsignataire='" & sqlchaine(orgtab(wbourrin)) & "'"
                Next
                requete = requete & ")"
            End If
            requete = requete & ")"
        End If

        ' ctrats only ever holds "0" or "1", so this ungrouped clause is always added. It is
        ' limited to the numcontrat pattern only when ctconv is set.
        If ctrats = "1" Or ctrats = "0" Then
            requete = requete & " or (conventiongroupee='0'"
            If ctconv <> "" Then requete = requete & " and numcontrat like '" & sqlchaine(ctconv) & "'"
            requete = requete & ")"
        End If

        requete = requete & ") order by identsignataire"

        newrs = bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        wreconnaiss = True
        If newrs.EOF And newrs.BOF Then
            wreconnaiss = False
        Else

            ' Le regime et ses subdivisions ayant déjà été informés et confirmés, on
            ' joue de permissivité sur la base pour trouver une val.

            If (regime & caisse & centre) <> "" Then
                wreconnaiss = False

                'critere secondaire
                Do While Not newrs.EOF
                    If okcorreg(regime, caisse, centre, newrs!criteresecondaire) Then
                        wreconnaiss = True
                    End If
                    newrs.MoveNext()
                Loop
            End If


            ' The region scan above leaves the cursor at EOF, so it is rewound for the ident
            ' search.
            newrs.MoveFirst()
        End If

        ' cas non sérieux ou aucun resultat. On remplace ctconv par le cpl STS primitif.

        If wreconnaiss = False And ctrats = "0" And ctconv <> "" Then

            requete = "select * from mutuelles4 where (specialite=" & situcps(situec).Fields(13) & ") and ((presta is null or presta='') and (typepresta is null or typepresta='' or typepresta='M')) and (typeconvention is null or typeconvention='' or typeconvention='RO') and (criteresecondaire like '" & sqlchaine(regime) & "*')"

            newrs.Close()
            newrs = Nothing
            newrs = bdd.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        End If

        If newrs.EOF And newrs.BOF Then
            recherche_OC_unique = False
            numOC = "" : ident = 0
            newrs.Close()
            newrs = Nothing
        Else

            Dim top_trouveident As Boolean
            top_trouveident = False
            ' If the caller's ident is among the rows, the cursor stops on it; otherwise it is
            ' rewound to the first row.
            Do
                If ident = newrs.fields("numero").Value Then
                    top_trouveident = True
                    Exit Do
                End If
                newrs.MoveNext()
            Loop Until top_trouveident Or newrs.EOF
            If Not top_trouveident Then newrs.MoveFirst()


            ' When ident is not found the loop has visited every row, so the snapshot's
            ' RecordCount is the full count. The user chooses when there are several rows or when
            ' the afficheconventionunique setting (default 1) asks for it.
            If Not top_trouveident And (newrs.RecordCount > 1 Or GetPrivateProfileint("general", "afficheconventionunique", 1, tcecini) = 1) Then

                ident = interface_librairie.afficheChoixConventionOC_Unique(newrs, regime & caisse & centre, numOC)
                recherche_OC_unique = True

            Else
                ' Scans from the current row for the first region match. If none matches, the
                ' result stays False, but modegestion is still set to 1 below.
                Do
                    If okcorreg(regime, caisse, centre, videsinull(newrs!criteresecondaire)) Then
                        ident = videsinull(newrs!numero) : recherche_OC_unique = True : Exit Do
                    End If
                    newrs.MoveNext()
                Loop Until newrs.EOF
            End If

            modegestion = 1
            newrs.Close()
            newrs = Nothing
        End If

    End Function

    ''' <summary>
    ''' Searches for a separate-routing convention. complementaireEDI is decoded into a routing type
    ''' and up to four criterion codes, mutregroup is queried for matching signatories of the
    ''' contract, and mutuelles4 is queried for rows of the current specialty signed by them or by
    ''' the contract. A row is then chosen by ident, by the user or by region, and modegestion is
    ''' set to 2.
    ''' </summary>
    Public Function recherche_OC_separee(ByRef contrat As String, ByRef regime As String, ByRef caisse As String, ByRef centre As String, ByRef Routage As String, ByRef servicemutuelle As String, _
           ByRef complementaireEDI As String, ByRef numOC As String, ByRef ident As Integer, ByRef modegestion As Object) As Boolean

        Dim ctconv As String = ""
        Dim ctrats As String = ""
        Dim AMCtab() As String = Nothing
        Dim orgtab() As String = Nothing
        Dim typtab() As String = Nothing
        Dim myroutage As String = ""
        Dim mycodeproc As String = ""
        Dim debprocode As String = ""
        Dim procode2 As String = ""
        Dim procode3 As String = ""
        Dim procode4 As String = ""
        Dim nbamc As Integer = 0
        Dim wwa As Integer
        Dim rssoc As DAO.Recordset

        ctconv = "" : ctrats = "0" : recherche_OC_separee = False

        ctconv = contrat : myroutage = Routage

        ' A leading "1" gives the routing type in characters 2-3 and one code in 4-6. A leading
        ' "2" adds a second type in 4-5 and codes in 6-8, 9-11, 12-14 and 15-17. Example: "1AB123"
        ' gives myroutage "AB" and debprocode "123". Any other first character keeps the Routage
        ' argument.
        If Trim(Left(complementaireEDI, 1)) = "" Then
            debprocode = ""
            myroutage = ""
        Else
            Select Case Left(complementaireEDI, 1)
                Case "1"
                    myroutage = Mid(complementaireEDI, 2, 2) : debprocode = Mid(complementaireEDI, 4, 3)
                Case "2"
                    myroutage = Mid(complementaireEDI, 2, 2)
                    mycodeproc = Mid(complementaireEDI, 4, 2) : debprocode = Mid(complementaireEDI, 6, 3) : procode2 = Mid(complementaireEDI, 9, 3)
                    procode3 = Mid(complementaireEDI, 12, 3) : procode4 = Mid(complementaireEDI, 15, 3)
            End Select
        End If

        ' With neither a code nor a routing type, the text ends at "where" and the AMC clause
        ' below is appended without "and". The query is skipped at the check below when ctconv is
        ' also empty.
        If debprocode = "" Then
            If myroutage = "" Then
                sqlstr = "select * from mutregroup where"
            Else
                ' debprocode is empty here, so this compares critsec with the empty string.
                sqlstr = "select * from mutregroup where (critsec is null or critsec='" & sqlchaine(debprocode) & "')"
            End If
        Else
            sqlstr = "select * from mutregroup where (critsec='" & sqlchaine(debprocode) & "'"
            If procode2 <> "" Then sqlstr = sqlstr & " or critsec='" & sqlchaine(procode2) & "'"
            If procode3 <> "" Then sqlstr = sqlstr & " or critsec='" & sqlchaine(procode3) & "'"
            If procode4 <> "" Then sqlstr = sqlstr & " or critsec='" & sqlchaine(procode4) & "'"
            sqlstr = sqlstr & " or critsec is null or critsec='') "

        End If
        If myroutage <> "" Then
            If mycodeproc <> "" Then
                sqlstr = sqlstr & " and (typconv='" & sqlchaine(myroutage) & "' or typconv='" & sqlchaine(mycodeproc) & "')"
            Else
                sqlstr = sqlstr & " and typconv='" & sqlchaine(myroutage) & "'"
            End If
        End If

        If ctconv <> "" Then
            If debprocode = "" And myroutage = "" Then
                sqlstr = sqlstr & " AMC='" & sqlchaine(ctconv) & "'"
            Else
                sqlstr = sqlstr & " and AMC='" & sqlchaine(ctconv) & "'"
            End If
        End If

        sqlstr = sqlstr & " order by critsec"

        If ctconv = "" And debprocode = "" And myroutage = "" Then
            recherche_OC_separee = False : numOC = ""
        Else
            rssoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
            If Not (rssoc.EOF And rssoc.BOF) Then

                ' Unlike recherche_OC_unique, every mutregroup row is kept, with no region filter,
                ' and each row's signatory and convention type are recorded in step.
                Do While Not rssoc.EOF
                    nbamc += 1
                    ReDim Preserve AMCtab(nbamc)
                    ReDim Preserve orgtab(nbamc)
                    ReDim Preserve typtab(nbamc)

                    AMCtab(nbamc) = videsinull(rssoc!AMC)
                    ctrats = "1"

                    orgtab(nbamc) = videsinull(rssoc!orgsignataire)

                    typtab(nbamc) = videsinull(rssoc!typconv)
                    rssoc.MoveNext()
                Loop
            End If

            rssoc.Close()
            If nbamc = 0 And ctconv = "" Then
                recherche_OC_separee = False : numOC = ""
            Else


                ' Each collected signatory is paired with its own convention type. The contract
                ' number is also accepted as a signatory and is the only criterion when mutregroup
                ' returned nothing.
                sqlstr = "select * from mutuelles4 where (specialite=" & situcps(situec).Fields(13) & ") and "
                If nbamc = 0 Then
                    sqlstr = sqlstr & " identsignataire='" & sqlchaine(ctconv) & "'"
                Else
                    sqlstr = sqlstr & "((identsignataire='" & sqlchaine(orgtab(1)) & "' and typeconvention='" & sqlchaine(typtab(1)) & "')"
                    For wwa = 2 To nbamc
                        sqlstr = sqlstr & " or (identsignataire='" & sqlchaine(orgtab(wwa)) & "' and typeconvention='" & sqlchaine(typtab(wwa)) & "')"
                    Next

                    sqlstr = sqlstr & " or identsignataire='" & sqlchaine(ctconv) & "')"
                End If

                If myroutage <> "" Then

                    If mycodeproc <> "" Then
                        sqlstr = sqlstr & " and (typeconvention='" & sqlchaine(myroutage) & "' or typeconvention='" & sqlchaine(mycodeproc) & "')"
                    Else
                        sqlstr = sqlstr & " and typeconvention='" & sqlchaine(myroutage) & "'"
                    End If
                End If
                rssoc = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
                If rssoc.EOF And rssoc.BOF Then
                    recherche_OC_separee = False : numOC = ""
                Else

                    Dim top_trouveident As Boolean
                    top_trouveident = False
                    Do
                        If ident = rssoc.fields("numero").Value Then
                            top_trouveident = True
                            Exit Do
                        End If
                        rssoc.MoveNext()
                    Loop Until top_trouveident Or rssoc.EOF
                    If Not top_trouveident Then rssoc.MoveFirst()

                    ' The user picks a row when ident was not found and there are several rows or
                    ' the setting asks for it. An empty choice falls back to the contract number
                    ' when signatories were found.
                    If (rssoc.RecordCount > 1 Or GetPrivateProfileint("general", "afficheconventionunique", 1, tcecini) = 1) And Not top_trouveident Then
                        Dim numOC_entree As String = ""

                        ident = interface_librairie.afficheChoixConventionOC_Separe(rssoc, numOC_entree)

                        'Le numéro d'OC récupéré est soit le résultat du click dans la grille, soit le contrat si
                        'la grille ne contenait que 1 enregistrement, ou si l'utilisateur a cliqué sur faire sans 
                        If numOC_entree = "" And ctrats = "1" Then
                            numOC = ctconv
                        Else
                            numOC = numOC_entree
                        End If
                        recherche_OC_separee = True
                    ElseIf nbamc = 0 Then
                        ident = videsinull(rssoc!numero)
                        recherche_OC_separee = True
                    Else
                        ' With signatories, the first row passing okcorreg from the current
                        ' position supplies ident and numOC, using the contract number when
                        ' numcontrat is blank.
                        Do
                            If okcorreg(regime, caisse, centre, videsinull(rssoc!criteresecondaire)) Then
                                If videsinull(rssoc!numcontrat) = "" And ctrats = "1" Then
                                    numOC = ctconv
                                Else
                                    numOC = videsinull(rssoc!numcontrat)
                                End If
                                ident = videsinull(rssoc!numero)
                                recherche_OC_separee = True

                                Exit Do
                            End If
                            rssoc.MoveNext()
                        Loop Until rssoc.EOF
                    End If
                    ' Any non-empty mutuelles4 result marks the claim as mode 2, even when no row
                    ' passed the region test.
                    modegestion = 2
                End If
                rssoc.Close()
                rssoc = Nothing
            End If
        End If

    End Function


    ''' <summary>
    ''' Tests whether a regime/caisse/centre triple matches a stored 9-character pattern (2 + 3 + 4
    ''' characters). The pattern can be a String or a DAO field: a null field fails and an empty
    ''' pattern matches everything. Each slice must have the same length as the value it is compared
    ''' with; a pattern of just "01" fails against caisse "123", because its caisse slice is "".
    ''' </summary>
    Public Function okcorreg(ByVal reg As String, ByVal cai As String, ByVal cen As String, ByVal regcaicenbrut As Object) As Boolean
        Dim wcaitab As String = cai

        okcorreg = False

        Dim regcaicen As String

        If TypeOf regcaicenbrut Is String Then
            regcaicen = regcaicenbrut
        ElseIf isdbnull(regcaicenbrut.value) Then
            Exit Function
        Else
            regcaicen = regcaicenbrut.value
        End If

        If regcaicen = "" Then
            okcorreg = True
        Else

            ' correction du régime entrant du tableau qui peut être amputé du dernier 1 à forcer.

            If reg = "02" Then
                ' For regime "02" a caisse ending in 5 is compared as if it ended in 1: "125" is
                ' tested as "121".
                If Right(wcaitab, 1) = "5" Then
                    wcaitab = Left(wcaitab, 2) & "1"
                End If
            End If

            ' A '?' in the stored pattern matches any character. So "01???????" matches regime
            ' "01" with any three-character caisse and any four-character centre.
            If compinterro(reg, Left(regcaicen, 2)) Then
                If compinterro(wcaitab, Mid(regcaicen, 3, 3)) Then

                    If compinterro(cen, Mid(regcaicen, 6, 4)) Then

                        okcorreg = True
                    End If
                End If
            End If
        End If

    End Function

    ''' <summary>
    ''' True when both values have the same length and every character of un equals the one in deux
    ''' or deux has '?' there. Example: "0123" against "01?3" is True; "012" against "01??" is False
    ''' on length.
    ''' </summary>
    Function compinterro(ByRef un, ByRef deux) As Boolean

        Dim wbourrin As Integer

        compinterro = True

        If Len(un) <> Len(deux) Then
            compinterro = False : Exit Function
        Else
            For wbourrin = 1 To Len(un)
                If Mid(un, wbourrin, 1) <> Mid(deux, wbourrin, 1) And Mid(deux, wbourrin, 1) <> "?" Then _
                    compinterro = False : Exit For
            Next
        End If

    End Function


    ''' <summary>
    ''' Pads the shorter value with '?' before the same character test. Only padding on deux acts as
    ''' a wildcard, so un "1234" against deux "12" is True (compared with "12??"), but un "12"
    ''' against deux "1234" is False.
    ''' </summary>
    Function compinterroacte(ByRef un, ByRef deux) As Boolean

        Dim wbourrin As Integer
        compinterroacte = True

        Dim chaine1 As String = un
        Dim chaine2 As String = deux

        If Len(un) <> Len(deux) Then

            If Len(un) < Len(deux) Then
                For wbourrin = Len(un) + 1 To Len(deux)
                    chaine1 = chaine1 & "?"
                Next
            Else
                For wbourrin = Len(deux) + 1 To Len(un)
                    chaine2 = chaine2 & "?"
                Next
            End If
        End If

        If Len(chaine1) <> Len(chaine2) Then
            compinterroacte = False
            Exit Function
        End If

        For wbourrin = 1 To Len(chaine1)
            If Mid(chaine1, wbourrin, 1) <> Mid(chaine2, wbourrin, 1) And Mid(chaine2, wbourrin, 1) <> "?" Then
                compinterroacte = False
                Exit For
            End If
        Next

    End Function


    ''' <summary>
    ''' Writes the trimmed AMC value into the STS services field of the beneficiary's first mutuelle
    ''' entry whose rights period covers dateavoir. It stops without writing if that entry already
    ''' holds AMC. Period j is paired with mutuelle entry j, and only while such an entry exists.
    ''' </summary>
    Public Sub majamcmutuelle(ByRef ind, ByRef AMC, ByRef dateavoir)

        Dim j As Integer
        Dim wdat As String
        Dim date1 As Date
        Dim date2 As Date

        If VITALE.cbenef(ind).nbpermutuelle > 0 Then
            For j = 1 To VITALE.cbenef(ind).nbpermutuelle
                ' The stored rights dates are read as year in characters 1-4, month in 5-6 and day
                ' in 7-8, and rebuilt as day/month/year text. An unparsable date stops the whole
                ' scan.
                wdat = Mid$(VITALE.cbenef(ind).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(ind).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(ind).perdmut(j).Fields(VITALE_MUT_DEBUTDROITS), 1, 4)
                If Not IsDate(wdat) Then Exit For Else date1 = CDate(wdat)
                wdat = Mid$(VITALE.cbenef(ind).perdmut(j).Fields(VITALE_MUT_FINDROITS), 7, 2) & "/" & Mid$(VITALE.cbenef(ind).perdmut(j).Fields(VITALE_MUT_FINDROITS), 5, 2) & "/" & Mid$(VITALE.cbenef(ind).perdmut(j).Fields(VITALE_MUT_FINDROITS), 1, 4)

                If Not IsDate(wdat) Then Exit For Else date2 = CDate(wdat)
                If VITALE.cbenef(ind).nbmutuelle >= j Then
                    'si la validité de la mutuelle englobe la date d'avoir
                    If DateDiff(DateInterval.Day, CDate(dateavoir), date1) <= 0 And DateDiff(DateInterval.Day, CDate(dateavoir), date2) >= 0 Then
                        If VITALE.cbenef(ind).mutuelle(j).Fields(VITALE_MUT_SERVICESSTS) = AMC Then Exit For
                        VITALE.cbenef(ind).mutuelle(j).Fields(VITALE_MUT_SERVICESSTS) = Trim(AMC) : Exit Sub
                    End If
                End If
            Next
        End If

    End Sub


End Module
